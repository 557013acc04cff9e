' Copies the choices shown in the MetadataValuesLstVw grid into MetadataDefaults.MetadataSettings,
' with one private method per metadata field. The fields are the file and folder created-by and
' modified-by users, the file and folder created and modified dates, the discussion board
' last-updated date, the file and folder content types, the check-in comments and the folder name.
' Each method fetches the row at its own index field and reads column 1 as the chosen option text,
' column 2 as the value and column 3 as the alternate value. It then maps the option text to an
' XPlica enum by comparing it with the three Strings2 choice texts. The list view, the index
' fields and the MetadataSettings object are the shared state, and none of these methods reads
' what another one writes. Each method catches any exception, logs its message and returns, and
' anything it wrote before the failure stays in place.
Imports ExportWizard
Imports Logging

Namespace ActivityLogExport
Partial Public Class MappingSettingsForm
    Implements AppHost.IColumnEditor, AppHost.IColumnPage, AppHost.IFormState
#Region "Apply SystemUserUpdate Settings"
    ''' <summary>
    ''' Reads the file created-by row and stores its option, value and alternate user. The three
    ''' choices map to UseDefault, UseCurrentUserDetails and Import. For example, if column 1 equals
    ''' Strings2.SecondChoiceText() and column 2 holds some user text, FileCreatedByOptions becomes
    ''' UseCurrentUserDetails, FileCreatedBy becomes that text and ImportFileCreatedBy stays True.
    ''' </summary>
    Private Sub ApplyFileCreatedBy()
        Try
            ' Items.Item throws if intFileCreatedBy is outside the list's range, and SubItems(3)
            ' throws if the row has fewer than four columns. Either failure goes to the Catch
            ' below before any setting is changed.
            Dim lvItem As ListViewItem = MetadataValuesLstVw.Items.Item(intFileCreatedBy)
            Dim strMetaDataOption = lvItem.SubItems(1).Text
            Dim strMetaDataOptionValue = lvItem.SubItems(2).Text
            Dim alternateValue = lvItem.SubItems(3).Text
            Dim intAlternateType As Integer = CInt(lvItem.SubItems(3).Tag)
            ' The import flag is set before the Select and is cleared only by the Case Else. After
            ' a complete run it is therefore True when the option text matched a choice and False
            ' when it did not.
            MetadataDefaults.MetadataSettings.ImportFileCreatedBy = True
            ' Select Case tests the cases from top to bottom and takes the first one whose text
            ' equals the option. The string comparison follows the project's Option Compare
            ' setting. If two Strings2 choice texts were ever equal, the earlier case would win.
            Select Case strMetaDataOption
                Case Strings2.FirstChoiceText()
                    MetadataDefaults.MetadataSettings.FileCreatedByOptions = Pelvera.XPlica.SystemUserUpdateOptions.UseDefault
                    MetadataDefaults.MetadataSettings.FileCreatedBy = strMetaDataOptionValue
                Case Strings2.SecondChoiceText()
                    MetadataDefaults.MetadataSettings.FileCreatedByOptions = Pelvera.XPlica.SystemUserUpdateOptions.UseCurrentUserDetails
                    MetadataDefaults.MetadataSettings.FileCreatedBy = strMetaDataOptionValue
                Case Strings2.ThirdChoiceText()
                    MetadataDefaults.MetadataSettings.FileCreatedByOptions = Pelvera.XPlica.SystemUserUpdateOptions.Import
                    MetadataDefaults.MetadataSettings.FileCreatedBy = strMetaDataOptionValue
                ' Option text that matches none of the choices switches the import off and resets
                ' the option to Default. FileCreatedBy is not written here, so it keeps whatever
                ' value it held before this call.
                Case Else
                    MetadataDefaults.MetadataSettings.ImportFileCreatedBy = False
                    MetadataDefaults.MetadataSettings.FileCreatedByOptions = Pelvera.XPlica.SystemUserUpdateOptions.Default
            End Select

            ' The alternate type comes from the Tag of column 3, which is turned into text and
            ' parsed: a Tag of 2 or "2" gives 2, while Nothing or non-numeric text throws. This
            ' runs after the Select, so such a failure leaves the option and import flag already
            ' updated and skips the alternate text on the next line.
            MetadataDefaults.MetadataSettings.AlternateFileCreatedByType = Integer.Parse(lvItem.SubItems(3).Tag)
            ' The alternate value and type are stored whichever case matched, including the Case
            ' Else that disabled the import.
            MetadataDefaults.MetadataSettings.AlternateFileCreatedBy = alternateValue

        Catch ex As Exception
            ' Only the exception message is logged. The method then returns normally, so the
            ' caller carries on as if the apply had succeeded.
            LogManager.GetLogger().WriteToLog(Strings2.LogSource(), Strings2.ApplyFileCreatedByError(), ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Uses the same mapping as ApplyFileCreatedBy, applied to the file modified-by row and the
    ''' FileModifiedBy properties. The first choice maps to UseDefault, the second to
    ''' UseCurrentUserDetails and the third to Import, and any other text disables
    ''' ImportFileModifiedBy.
    ''' </summary>
    Private Sub ApplyFileModifiedBy()
        Try
            Dim lvItem As ListViewItem = MetadataValuesLstVw.Items.Item(intFileModifiedBy)
            Dim strMetaDataOption = lvItem.SubItems(1).Text
            Dim strMetaDataOptionValue = lvItem.SubItems(2).Text
            Dim alternateValue = lvItem.SubItems(3).Text
            ' Set before the Select so that the Case Else can turn it off; a matched choice leaves
            ' it True.
            MetadataDefaults.MetadataSettings.ImportFileModifiedBy = True
            Select Case strMetaDataOption
                Case Strings2.FirstChoiceText()
                    MetadataDefaults.MetadataSettings.FileModifiedByOptions = Pelvera.XPlica.SystemUserUpdateOptions.UseDefault
                    MetadataDefaults.MetadataSettings.FileModifiedBy = strMetaDataOptionValue
                Case Strings2.SecondChoiceText()
                    MetadataDefaults.MetadataSettings.FileModifiedByOptions = Pelvera.XPlica.SystemUserUpdateOptions.UseCurrentUserDetails
                    MetadataDefaults.MetadataSettings.FileModifiedBy = strMetaDataOptionValue
                Case Strings2.ThirdChoiceText()
                    MetadataDefaults.MetadataSettings.FileModifiedByOptions = Pelvera.XPlica.SystemUserUpdateOptions.Import
                    MetadataDefaults.MetadataSettings.FileModifiedBy = strMetaDataOptionValue
                Case Else
                    MetadataDefaults.MetadataSettings.ImportFileModifiedBy = False
                    MetadataDefaults.MetadataSettings.FileModifiedByOptions = Pelvera.XPlica.SystemUserUpdateOptions.Default
            End Select

            ' This parse runs after the option is stored. A missing or non-numeric Tag on column 3
            ' therefore stops the method here, with FileModifiedByOptions already changed and
            ' AlternateFileModifiedBy not written.
            MetadataDefaults.MetadataSettings.AlternateFileModifiedByType = Integer.Parse(lvItem.SubItems(3).Tag)
            MetadataDefaults.MetadataSettings.AlternateFileModifiedBy = alternateValue
        Catch ex As Exception
            LogManager.GetLogger().WriteToLog(Strings2.LogSource(), Strings2.ApplyFileModifiedByError(), ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Applies the folder created-by row to the FolderCreatedBy properties with the same three-way
    ''' user mapping. Unmatched option text turns ImportFolderCreatedBy off and leaves
    ''' FolderCreatedBy at its earlier value.
    ''' </summary>
    Private Sub ApplyFolderCreatedBy()
        Try
            Dim lvItem As ListViewItem = MetadataValuesLstVw.Items.Item(intFolderCreatedBy)
            Dim strMetaDataOption = lvItem.SubItems(1).Text
            Dim strMetaDataOptionValue = lvItem.SubItems(2).Text
            Dim alternateValue = lvItem.SubItems(3).Text
            MetadataDefaults.MetadataSettings.ImportFolderCreatedBy = True
            Select Case strMetaDataOption
                Case Strings2.FirstChoiceText()
                    MetadataDefaults.MetadataSettings.FolderCreatedByOptions = Pelvera.XPlica.SystemUserUpdateOptions.UseDefault
                    MetadataDefaults.MetadataSettings.FolderCreatedBy = strMetaDataOptionValue
                Case Strings2.SecondChoiceText()
                    MetadataDefaults.MetadataSettings.FolderCreatedByOptions = Pelvera.XPlica.SystemUserUpdateOptions.UseCurrentUserDetails
                    MetadataDefaults.MetadataSettings.FolderCreatedBy = strMetaDataOptionValue
                Case Strings2.ThirdChoiceText()
                    MetadataDefaults.MetadataSettings.FolderCreatedByOptions = Pelvera.XPlica.SystemUserUpdateOptions.Import
                    MetadataDefaults.MetadataSettings.FolderCreatedBy = strMetaDataOptionValue
                Case Else
                    MetadataDefaults.MetadataSettings.ImportFolderCreatedBy = False
                    MetadataDefaults.MetadataSettings.FolderCreatedByOptions = Pelvera.XPlica.SystemUserUpdateOptions.Default
            End Select
            ' The alternate type and text are written after the Select for every outcome. The
            ' Integer.Parse of the column 3 Tag must succeed before AlternateFolderCreatedBy is
            ' written at all.
            MetadataDefaults.MetadataSettings.AlternateFolderCreatedByType = Integer.Parse(lvItem.SubItems(3).Tag)
            MetadataDefaults.MetadataSettings.AlternateFolderCreatedBy = alternateValue
        Catch ex As Exception
            LogManager.GetLogger().WriteToLog(Strings2.LogSource(), Strings2.ApplyFolderCreatedByError(), ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Applies the folder modified-by row to the FolderModifiedBy properties. It uses the same
    ''' choice-to-option mapping and the same import-flag handling as the other created-by and
    ''' modified-by methods.
    ''' </summary>
    Private Sub ApplyFolderModifiedBy()
        Try
            Dim lvItem As ListViewItem = MetadataValuesLstVw.Items.Item(intFolderModifiedBy)
            Dim strMetaDataOption = lvItem.SubItems(1).Text
            Dim strMetaDataOptionValue = lvItem.SubItems(2).Text
            Dim alternateValue = lvItem.SubItems(3).Text
            MetadataDefaults.MetadataSettings.ImportFolderModifiedBy = True
            Select Case strMetaDataOption
                Case Strings2.FirstChoiceText()
                    MetadataDefaults.MetadataSettings.FolderModifiedByOptions = Pelvera.XPlica.SystemUserUpdateOptions.UseDefault
                    MetadataDefaults.MetadataSettings.FolderModifiedBy = strMetaDataOptionValue
                Case Strings2.SecondChoiceText()
                    MetadataDefaults.MetadataSettings.FolderModifiedByOptions = Pelvera.XPlica.SystemUserUpdateOptions.UseCurrentUserDetails
                    MetadataDefaults.MetadataSettings.FolderModifiedBy = strMetaDataOptionValue
                Case Strings2.ThirdChoiceText()
                    MetadataDefaults.MetadataSettings.FolderModifiedByOptions = Pelvera.XPlica.SystemUserUpdateOptions.Import
                    MetadataDefaults.MetadataSettings.FolderModifiedBy = strMetaDataOptionValue
                Case Else
                    MetadataDefaults.MetadataSettings.ImportFolderModifiedBy = False
                    MetadataDefaults.MetadataSettings.FolderModifiedByOptions = Pelvera.XPlica.SystemUserUpdateOptions.Default
            End Select
            MetadataDefaults.MetadataSettings.AlternateFolderModifiedByType = Integer.Parse(lvItem.SubItems(3).Tag)
            MetadataDefaults.MetadataSettings.AlternateFolderModifiedBy = alternateValue
        Catch ex As Exception
            LogManager.GetLogger().WriteToLog(Strings2.LogSource(), Strings2.ApplyFolderModifiedByError(), ex.Message)
        End Try
    End Sub
#End Region
#Region "Apply DateTimeControl Settings"
    ''' <summary>
    ''' Applies the file created-date row. Unlike the user fields, the first choice maps to Import
    ''' here, the second to UseCurrentSystemDateAndTime and the third to UseLastUpdatedDate. The
    ''' same first choice text therefore means Import for dates but UseDefault for users. No
    ''' alternate type is parsed for dates; only the column 3 text is kept.
    ''' </summary>
    Private Sub ApplyFileCreatedDate()
        Try
            Dim lvItem As ListViewItem = MetadataValuesLstVw.Items.Item(intFileCreatedDate)
            Dim strMetaDataOption = lvItem.SubItems(1).Text
            Dim strMetaDataOptionValue = lvItem.SubItems(2).Text
            Dim alternateValue = lvItem.SubItems(3).Text
            MetadataDefaults.MetadataSettings.ImportFileCreatedDate = True
            ' The cases are listed as second, third, first. The listing order only matters if two
            ' choice texts are equal, in which case the one listed first wins.
            Select Case strMetaDataOption
                Case Strings2.SecondChoiceText()
                    MetadataDefaults.MetadataSettings.FileCreatedDateOptions = Pelvera.XPlica.SystemDateUpdateOptions.UseCurrentSystemDateAndTime
                    MetadataDefaults.MetadataSettings.FileCreatedDate = strMetaDataOptionValue
                Case Strings2.ThirdChoiceText()
                    MetadataDefaults.MetadataSettings.FileCreatedDateOptions = Pelvera.XPlica.SystemDateUpdateOptions.UseLastUpdatedDate
                    MetadataDefaults.MetadataSettings.FileCreatedDate = strMetaDataOptionValue
                Case Strings2.FirstChoiceText()
                    MetadataDefaults.MetadataSettings.FileCreatedDateOptions = Pelvera.XPlica.SystemDateUpdateOptions.Import
                    MetadataDefaults.MetadataSettings.FileCreatedDate = strMetaDataOptionValue
                ' Unmatched text disables the date import and resets the option to Default without
                ' touching FileCreatedDate.
                Case Else
                    MetadataDefaults.MetadataSettings.ImportFileCreatedDate = False
                    MetadataDefaults.MetadataSettings.FileCreatedDateOptions = Pelvera.XPlica.SystemDateUpdateOptions.Default
            End Select
            ' Stored whichever case ran. It is a plain string assignment, so no parse step can
            ' fail after the Select here.
            MetadataDefaults.MetadataSettings.AlternateFileCreatedDate = alternateValue
        Catch ex As Exception
            LogManager.GetLogger().WriteToLog(Strings2.LogSource(), Strings2.ApplyFileCreatedDateError(), ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Applies the discussion board last-updated row with the same date mapping: the first choice
    ''' maps to Import, the second to UseCurrentSystemDateAndTime and the third to
    ''' UseLastUpdatedDate. Failures are logged under Strings2.LogSource2 rather than the LogSource
    ''' used by every other method in this file.
    ''' </summary>
    Private Sub ApplyDiscussionBoardUpdatedDate()
        Try
            ' The row index comes from intdiscussionBoardLastUpdated. An index past the end of the
            ' list raises an exception that the Catch logs, with no setting changed.
            Dim lvItem As ListViewItem = MetadataValuesLstVw.Items.Item(intdiscussionBoardLastUpdated)
            Dim strMetaDataOption = lvItem.SubItems(1).Text
            Dim strMetaDataOptionValue = lvItem.SubItems(2).Text
            Dim alternateValue = lvItem.SubItems(3).Text
            MetadataDefaults.MetadataSettings.ImportDiscussionBoardLastUpdatedDate = True
            Select Case strMetaDataOption
                Case Strings2.ThirdChoiceText()
                    MetadataDefaults.MetadataSettings.DiscussionBoardLastUpdatedDateOptions = Pelvera.XPlica.SystemDateUpdateOptions.UseLastUpdatedDate
                    MetadataDefaults.MetadataSettings.DiscussionBoardLastUpdatedDate = strMetaDataOptionValue
                Case Strings2.SecondChoiceText()
                    MetadataDefaults.MetadataSettings.DiscussionBoardLastUpdatedDateOptions = Pelvera.XPlica.SystemDateUpdateOptions.UseCurrentSystemDateAndTime
                    MetadataDefaults.MetadataSettings.DiscussionBoardLastUpdatedDate = strMetaDataOptionValue
                Case Strings2.FirstChoiceText()
                    MetadataDefaults.MetadataSettings.DiscussionBoardLastUpdatedDateOptions = Pelvera.XPlica.SystemDateUpdateOptions.Import
                    MetadataDefaults.MetadataSettings.DiscussionBoardLastUpdatedDate = strMetaDataOptionValue
                Case Else
                    MetadataDefaults.MetadataSettings.DiscussionBoardLastUpdatedDateOptions = Pelvera.XPlica.SystemDateUpdateOptions.Default
                    MetadataDefaults.MetadataSettings.ImportDiscussionBoardLastUpdatedDate = False
            End Select
        Catch ex As Exception
            LogManager.GetLogger().WriteToLog(Strings2.LogSource2(), Strings2.ApplyDiscussionBoardUpdatedDateError(), ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Applies the file modified-date row with the date mapping. Unmatched text sets
    ''' FileModifiedDateOptions to Default and ImportFileModifiedDate to False, and leaves
    ''' FileModifiedDate as it was.
    ''' </summary>
    Private Sub ApplyFileModifiedDate()
        Try
            Dim lvItem As ListViewItem = MetadataValuesLstVw.Items.Item(intFileModifiedDate)
            Dim strMetaDataOption = lvItem.SubItems(1).Text
            Dim strMetaDataOptionValue = lvItem.SubItems(2).Text
            Dim alternateValue = lvItem.SubItems(3).Text
            MetadataDefaults.MetadataSettings.ImportFileModifiedDate = True
            Select Case strMetaDataOption
                Case Strings2.SecondChoiceText()
                    MetadataDefaults.MetadataSettings.FileModifiedDateOptions = Pelvera.XPlica.SystemDateUpdateOptions.UseCurrentSystemDateAndTime
                    MetadataDefaults.MetadataSettings.FileModifiedDate = strMetaDataOptionValue
                Case Strings2.ThirdChoiceText()
                    MetadataDefaults.MetadataSettings.FileModifiedDateOptions = Pelvera.XPlica.SystemDateUpdateOptions.UseLastUpdatedDate
                    MetadataDefaults.MetadataSettings.FileModifiedDate = strMetaDataOptionValue
                Case Strings2.FirstChoiceText()
                    MetadataDefaults.MetadataSettings.FileModifiedDateOptions = Pelvera.XPlica.SystemDateUpdateOptions.Import
                    MetadataDefaults.MetadataSettings.FileModifiedDate = strMetaDataOptionValue
                Case Else
                    MetadataDefaults.MetadataSettings.FileModifiedDateOptions = Pelvera.XPlica.SystemDateUpdateOptions.Default
                    MetadataDefaults.MetadataSettings.ImportFileModifiedDate = False
            End Select
            ' The alternate date text is copied as is. No date parsing happens here, so any text
            ' in column 3 is accepted.
            MetadataDefaults.MetadataSettings.AlternateFileModifiedDate = alternateValue
        Catch ex As Exception
            LogManager.GetLogger().WriteToLog(Strings2.LogSource(), Strings2.ApplyFileModifiedDateError(), ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Applies the folder created-date row. Its cases appear as second, first, third, but the
    ''' mapping matches the file date methods because each case compares against a fixed choice
    ''' text.
    ''' </summary>
    Private Sub ApplyFolderCreatedDate()
        Try
            Dim lvItem As ListViewItem = MetadataValuesLstVw.Items.Item(intFolderCreatedDate)
            Dim strMetaDataOption = lvItem.SubItems(1).Text
            Dim strMetaDataOptionValue = lvItem.SubItems(2).Text
            Dim alternateValue = lvItem.SubItems(3).Text
            MetadataDefaults.MetadataSettings.ImportFolderCreatedDate = True
            Select Case strMetaDataOption
                Case Strings2.SecondChoiceText()
                    MetadataDefaults.MetadataSettings.FolderCreatedDateOptions = Pelvera.XPlica.SystemDateUpdateOptions.UseCurrentSystemDateAndTime
                    MetadataDefaults.MetadataSettings.FolderCreatedDate = strMetaDataOptionValue
                Case Strings2.FirstChoiceText()
                    MetadataDefaults.MetadataSettings.FolderCreatedDateOptions = Pelvera.XPlica.SystemDateUpdateOptions.Import
                    MetadataDefaults.MetadataSettings.FolderCreatedDate = strMetaDataOptionValue
                Case Strings2.ThirdChoiceText()
                    MetadataDefaults.MetadataSettings.FolderCreatedDateOptions = Pelvera.XPlica.SystemDateUpdateOptions.UseLastUpdatedDate
                    MetadataDefaults.MetadataSettings.FolderCreatedDate = strMetaDataOptionValue
                Case Else
                    MetadataDefaults.MetadataSettings.ImportFolderCreatedDate = False
                    MetadataDefaults.MetadataSettings.FolderCreatedDateOptions = Pelvera.XPlica.SystemDateUpdateOptions.Default
            End Select
            ' As with the file dates, the alternate folder created date is the raw column 3 text,
            ' and it is written even when the import was switched off.
            MetadataDefaults.MetadataSettings.AlternateFolderCreatedDate = alternateValue
        Catch ex As Exception
            LogManager.GetLogger().WriteToLog(Strings2.LogSource(), Strings2.ApplyFolderCreatedDateError(), ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Applies the folder modified-date row with the same date mapping and fallback as
    ''' ApplyFolderCreatedDate, writing the FolderModifiedDate group of properties.
    ''' </summary>
    Private Sub ApplyFolderModifiedDate()
        Try
            Dim lvItem As ListViewItem = MetadataValuesLstVw.Items.Item(intFolderModifiedDate)
            Dim strMetaDataOption = lvItem.SubItems(1).Text
            Dim strMetaDataOptionValue = lvItem.SubItems(2).Text
            Dim alternateValue = lvItem.SubItems(3).Text
            MetadataDefaults.MetadataSettings.ImportFolderModifiedDate = True
            Select Case strMetaDataOption
                Case Strings2.SecondChoiceText()
                    MetadataDefaults.MetadataSettings.FolderModifiedDateOptions = Pelvera.XPlica.SystemDateUpdateOptions.UseCurrentSystemDateAndTime
                    MetadataDefaults.MetadataSettings.FolderModifiedDate = strMetaDataOptionValue
                Case Strings2.FirstChoiceText()
                    MetadataDefaults.MetadataSettings.FolderModifiedDateOptions = Pelvera.XPlica.SystemDateUpdateOptions.Import
                    MetadataDefaults.MetadataSettings.FolderModifiedDate = strMetaDataOptionValue
                Case Strings2.ThirdChoiceText()
                    MetadataDefaults.MetadataSettings.FolderModifiedDateOptions = Pelvera.XPlica.SystemDateUpdateOptions.UseLastUpdatedDate
                    MetadataDefaults.MetadataSettings.FolderModifiedDate = strMetaDataOptionValue
                Case Else
                    MetadataDefaults.MetadataSettings.FolderModifiedDateOptions = Pelvera.XPlica.SystemDateUpdateOptions.Default
                    MetadataDefaults.MetadataSettings.ImportFolderModifiedDate = False
            End Select
            MetadataDefaults.MetadataSettings.AlternateFolderModifiedDate = alternateValue
        Catch ex As Exception
            LogManager.GetLogger().WriteToLog(Strings2.LogSource(), Strings2.ApplyFolderModifiedDateError(), ex.Message)
        End Try
    End Sub
#End Region
#Region "Apply ContentTypeControl Settings"
    ''' <summary>
    ''' Applies the file content type row. The choices map to UseDefaultContentType,
    ''' UseNewContentType and UseExistingContentType. Content types have no import flag, so an
    ''' unmatched option only resets FileContentTypeOption to Default.
    ''' </summary>
    Private Sub ApplyFileContentType()
        Try
            Dim lvItem As ListViewItem = MetadataValuesLstVw.Items.Item(intFileContentType)
            Dim strMetaDataOption = lvItem.SubItems(1).Text
            Dim strMetaDataOptionValue = lvItem.SubItems(2).Text
            Dim alternateValue = lvItem.SubItems(3).Text
            Select Case strMetaDataOption
                Case Strings2.FirstChoiceText()
                    MetadataDefaults.MetadataSettings.FileContentTypeOption = Pelvera.XPlica.ContentTypeOptions.UseDefaultContentType
                    MetadataDefaults.MetadataSettings.FileContentType = strMetaDataOptionValue
                Case Strings2.SecondChoiceText()
                    MetadataDefaults.MetadataSettings.FileContentTypeOption = Pelvera.XPlica.ContentTypeOptions.UseNewContentType
                    MetadataDefaults.MetadataSettings.FileContentType = strMetaDataOptionValue
                Case Strings2.ThirdChoiceText()
                    MetadataDefaults.MetadataSettings.FileContentTypeOption = Pelvera.XPlica.ContentTypeOptions.UseExistingContentType
                    MetadataDefaults.MetadataSettings.FileContentType = strMetaDataOptionValue
                ' FileContentType is not cleared in the fallback, so a content type stored by an
                ' earlier apply remains alongside the Default option.
                Case Else
                    MetadataDefaults.MetadataSettings.FileContentTypeOption = Pelvera.XPlica.ContentTypeOptions.Default
            End Select
            ' Written after the Select for every outcome, including the Default fallback.
            MetadataDefaults.MetadataSettings.AlternateFileContentType = alternateValue
        Catch ex As Exception
            LogManager.GetLogger().WriteToLog(Strings2.LogSource(), Strings2.ApplyFileContentTypeError(), ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Applies the folder content type row, read at the index intFolderContentTypeBinding. It uses
    ''' the same three content-type options and the same Default fallback as ApplyFileContentType.
    ''' </summary>
    Private Sub ApplyFolderContentType()
        Try
            Dim lvItem As ListViewItem = MetadataValuesLstVw.Items.Item(intFolderContentTypeBinding)
            Dim strMetaDataOption = lvItem.SubItems(1).Text
            Dim strMetaDataOptionValue = lvItem.SubItems(2).Text
            Dim alternateValue = lvItem.SubItems(3).Text
            Select Case strMetaDataOption
                Case Strings2.FirstChoiceText()
                    MetadataDefaults.MetadataSettings.FolderContentTypeOption = Pelvera.XPlica.ContentTypeOptions.UseDefaultContentType
                    MetadataDefaults.MetadataSettings.FolderContentType = strMetaDataOptionValue
                Case Strings2.SecondChoiceText()
                    MetadataDefaults.MetadataSettings.FolderContentTypeOption = Pelvera.XPlica.ContentTypeOptions.UseNewContentType
                    MetadataDefaults.MetadataSettings.FolderContentType = strMetaDataOptionValue
                Case Strings2.ThirdChoiceText()
                    MetadataDefaults.MetadataSettings.FolderContentTypeOption = Pelvera.XPlica.ContentTypeOptions.UseExistingContentType
                    MetadataDefaults.MetadataSettings.FolderContentType = strMetaDataOptionValue
                Case Else
                    MetadataDefaults.MetadataSettings.FolderContentTypeOption = Pelvera.XPlica.ContentTypeOptions.Default
            End Select
            MetadataDefaults.MetadataSettings.AlternateFolderContentType = alternateValue
        Catch ex As Exception
            LogManager.GetLogger().WriteToLog(Strings2.LogSource(), Strings2.ApplyFolderContentTypeError(), ex.Message)
        End Try
    End Sub
#End Region
#Region "Apply CheckInComments Settings"
    ''' <summary>
    ''' Applies the check-in comment row. The first choice maps to UseXPlicaCheckInComment, the
    ''' second to UseNewCheckInComment and the third to UseExistingCheckInComment.
    ''' </summary>
    Private Sub ApplyCheckInComments()
        Try
            Dim lvItem As ListViewItem = MetadataValuesLstVw.Items.Item(intCheckInComments)
            Dim strMetaDataOption = lvItem.SubItems(1).Text
            Dim strMetaDataOptionValue = lvItem.SubItems(2).Text
            Dim alternateValue = lvItem.SubItems(3).Text
            Select Case strMetaDataOption
                Case Strings2.FirstChoiceText()
                    MetadataDefaults.MetadataSettings.CheckInCommentOption = Pelvera.XPlica.CheckInCommentOptions.UseXPlicaCheckInComment
                    MetadataDefaults.MetadataSettings.CheckInComments = strMetaDataOptionValue
                Case Strings2.SecondChoiceText()
                    MetadataDefaults.MetadataSettings.CheckInCommentOption = Pelvera.XPlica.CheckInCommentOptions.UseNewCheckInComment
                    MetadataDefaults.MetadataSettings.CheckInComments = strMetaDataOptionValue
                Case Strings2.ThirdChoiceText()
                    MetadataDefaults.MetadataSettings.CheckInCommentOption = Pelvera.XPlica.CheckInCommentOptions.UseExistingCheckInComment
                    MetadataDefaults.MetadataSettings.CheckInComments = strMetaDataOptionValue
                ' Unlike the other fallbacks, this one also clears the stored comment. A Default
                ' option therefore never keeps a comment from an earlier apply.
                Case Else
                    MetadataDefaults.MetadataSettings.CheckInCommentOption = Pelvera.XPlica.CheckInCommentOptions.Default
                    MetadataDefaults.MetadataSettings.CheckInComments = ""
            End Select
            ' The alternate comment is still written after a Default fallback.
            MetadataDefaults.MetadataSettings.AlternateCheckInComments = alternateValue
        Catch ex As Exception
            LogManager.GetLogger().WriteToLog(Strings2.LogSource(), Strings2.ApplyCheckInCommentsError(), ex.Message)
        End Try
    End Sub
#End Region
#Region "Apply Folder Name Settings"
    ''' <summary>
    ''' Applies the folder name row. The first choice maps to UseNewName, the second to
    ''' UseExistingName and the third to UseOriginalFile.
    ''' </summary>
    Private Sub ApplyFolderName()
        Try
            Dim lvItem As ListViewItem = MetadataValuesLstVw.Items.Item(intFolderName)
            Dim strMetaDataOption = lvItem.SubItems(1).Text
            Dim strMetaDataOptionValue = lvItem.SubItems(2).Text
            Dim alternateValue = lvItem.SubItems(3).Text
            ' This Select has no Case Else. Option text that matches none of the choices leaves
            ' FolderNameOption and FolderName exactly as they were before the call.
            Select Case strMetaDataOption
                Case Strings2.FirstChoiceText()
                    MetadataDefaults.MetadataSettings.FolderNameOption = Pelvera.XPlica.NameOptions.UseNewName
                    MetadataDefaults.MetadataSettings.FolderName = strMetaDataOptionValue
                Case Strings2.SecondChoiceText()
                    MetadataDefaults.MetadataSettings.FolderNameOption = Pelvera.XPlica.NameOptions.UseExistingName
                    MetadataDefaults.MetadataSettings.FolderName = strMetaDataOptionValue
                Case Strings2.ThirdChoiceText()
                    MetadataDefaults.MetadataSettings.FolderNameOption = Pelvera.XPlica.NameOptions.UseOriginalFile
                    MetadataDefaults.MetadataSettings.FolderName = strMetaDataOptionValue
            End Select
            ' AlternateFolderName is written whether or not a choice matched. For an unmatched
            ' row, it is the only folder-name setting that changes.
            MetadataDefaults.MetadataSettings.AlternateFolderName = alternateValue
        Catch ex As Exception
            ' Logged with the folder-name error text. As in the other methods, the exception is
            ' not rethrown.
            LogManager.GetLogger().WriteToLog(Strings2.LogSource(), Strings2.ApplyFolderNameError(), ex.Message)
        End Try
    End Sub
#End Region
End Class
End Namespace
