' Copies what the user chose in the rows of SettingsList into settingsMapping.MetadataSettings,
' with one private method per metadata field: content type, check-in comments, created/modified
' dates and users for files and folders, folder name and a discussion board date. Each method
' reads one fixed row. Sub-item 1 names the source, sub-item 2 holds the value or mapping, and
' sub-item 3 holds an alternate value, with its Tag giving an alternate type number for the user
' rows. The sub-item 1 text is compared with localized resource strings to pick a fixed value, an
' XML mapping, an SQL mapping, or no update. Each method writes only its own MetadataSettings
' properties, so their relative order does not matter. Each method catches and logs its own
' exceptions, so a failing row never propagates to the caller.
#Region " Imports "
Imports Pelvera.XPlica
Imports Contracts
Imports Logging
#End Region

Namespace ActivityLogReports
    Partial Public Class PermissionsForm
        Inherits System.Windows.Forms.Form
        Implements IDesignerSupport, IEntryView, IDestinationView

#Region " Methods "

        ''' <summary>
        ''' Turns the file content type row into FileContentTypeOption, FileContentType and
        ''' AlternateFileContentType. The source text in sub-item 1 decides the option, and the same
        ''' sub-item 2 text is stored as the value for all three recognised sources.
        ''' </summary>
        Private Sub ApplyFileContentType()
            Try
                ' The row must exist and have at least four sub-items (0 to 3). Otherwise the
                ' indexer throws, the Catch below logs it, and nothing in MetadataSettings is
                ' changed.
                Dim lvItem As ListViewItem = Me.SettingsList.Items(ImportFileContentTypeIndex)
                Dim col1Str As String = lvItem.SubItems(1).Text
                Dim col2Str As String = lvItem.SubItems(2).Text
                Dim mappingCol As String = lvItem.SubItems(3).Text

                ' The cases are tried top to bottom against resource strings fetched on each call,
                ' and the first equal string wins. For example, if sub-item 1 shows exactly the
                ' text stored under STRCONSTCOLUMN_1_SQL, the option becomes SQLMapping and
                ' FileContentType receives the sub-item 2 text.
                Select Case col1Str
                    Case resManager.GetString(STRCONSTCOLUMN_1_CONTENT)
                        settingsMapping.MetadataSettings.FileContentTypeOption = ContentTypeOptions.FixedValue
                        settingsMapping.MetadataSettings.FileContentType = col2Str
                    Case resManager.GetString(STRCONSTCOLUMN_1_XML)
                        settingsMapping.MetadataSettings.FileContentTypeOption = ContentTypeOptions.ImportValuesFromContentAsPerXMLMapping
                        settingsMapping.MetadataSettings.FileContentType = col2Str
                    Case resManager.GetString(STRCONSTCOLUMN_1_SQL)
                        settingsMapping.MetadataSettings.FileContentTypeOption = ContentTypeOptions.SQLMapping
                        settingsMapping.MetadataSettings.FileContentType = col2Str
                    ' Any other text, including an empty cell, selects DoNotUpdate.
                    ' FileContentType keeps whatever value it held before, because this branch
                    ' does not overwrite it.
                    Case Else
                        settingsMapping.MetadataSettings.FileContentTypeOption = ContentTypeOptions.DoNotUpdate
                End Select
                ' This runs after the Select for every source, including DoNotUpdate, so the
                ' alternate value always mirrors sub-item 3 once the row is read successfully.
                settingsMapping.MetadataSettings.AlternateFileContentType = mappingCol
            Catch ex As Exception
                ' Only the exception message is logged, under the import category with an action
                ' string specific to this field. Any property assigned before the failure keeps
                ' its new value.
                LogService.Current.WriteToLog(resManager.GetString(STRLOGCAT_EXTXPIMPORT), resManager.GetString(STRLOGACTION_SEARTHFILECONTENTTYPE), ex.Message)
            End Try

        End Sub

        ''' <summary>
        ''' Maps the check-in comments row to CheckInCommentOption, CheckInComments and
        ''' AlternateCheckInComments, using the same three-way source match as the content type
        ''' methods.
        ''' </summary>
        Private Sub ApplyFileCheckInComments()
            Try
                Dim lvItem As ListViewItem = Me.SettingsList.Items(ImportCheckInCommentsIndex)
                Dim col1Str As String = lvItem.SubItems(1).Text
                Dim col2Str As String = lvItem.SubItems(2).Text
                Dim mappingCol As String = lvItem.SubItems(3).Text

                Select Case col1Str
                    Case resManager.GetString(STRCONSTCOLUMN_1_CONTENT)
                        settingsMapping.MetadataSettings.CheckInCommentOption = CheckInCommentOptions.FixedValue
                        settingsMapping.MetadataSettings.CheckInComments = col2Str
                    Case resManager.GetString(STRCONSTCOLUMN_1_XML)
                        settingsMapping.MetadataSettings.CheckInCommentOption = CheckInCommentOptions.ImportValuesFromContentAsPerXMLMapping
                        settingsMapping.MetadataSettings.CheckInComments = col2Str
                    Case resManager.GetString(STRCONSTCOLUMN_1_SQL)
                        settingsMapping.MetadataSettings.CheckInCommentOption = CheckInCommentOptions.SQLMapping
                        settingsMapping.MetadataSettings.CheckInComments = col2Str
                    ' Unlike the content type methods, the unmatched branch also clears the stored
                    ' comment to an empty string. A comment set earlier therefore does not survive
                    ' a switch back to no update.
                    Case Else
                        settingsMapping.MetadataSettings.CheckInCommentOption = CheckInCommentOptions.DoNotUpdate
                        settingsMapping.MetadataSettings.CheckInComments = ""
                End Select
                ' Stored after the Select in every branch, so the alternate comment is taken from
                ' sub-item 3 even when updating is off.
                settingsMapping.MetadataSettings.AlternateCheckInComments = mappingCol
            Catch ex As Exception
                LogService.Current.WriteToLog(resManager.GetString(STRLOGCAT_EXTXPIMPORT), resManager.GetString(STRLOGACTION_SETUPDATECHKCMTS), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Maps the file created date row. Besides the option and value, it keeps the
        ''' ImportFileCreatedDate flag consistent with whether a recognised source was picked.
        ''' </summary>
        Private Sub ApplyFileCreatedDate()
            Try
                Dim lvItem As ListViewItem = Me.SettingsList.Items(ImportFileCreatedDate)
                Dim col1Str As String = lvItem.SubItems(1).Text
                Dim col2Str As String = lvItem.SubItems(2).Text
                Dim mappingCol As String = lvItem.SubItems(3).Text

                ' The flag is set before matching, so each recognised source leaves it True
                ' without setting it again. Only the Case Else branch turns it back off.
                settingsMapping.MetadataSettings.ImportFileCreatedDate = True
                ' Here the XML string is tested before SQL and fixed value. The order only matters
                ' if two resource strings were equal, in which case the earlier case takes the
                ' row.
                Select Case col1Str
                    Case resManager.GetString(STRCONSTCOLUMN_1_XML)
                        settingsMapping.MetadataSettings.FileCreatedDateOptions = SystemDateUpdateOptions.ImportValuesFromContentAsPerXMLMapping
                        settingsMapping.MetadataSettings.FileCreatedDate = col2Str
                    Case resManager.GetString(STRCONSTCOLUMN_1_SQL)
                        settingsMapping.MetadataSettings.FileCreatedDateOptions = SystemDateUpdateOptions.SQLMapping
                        settingsMapping.MetadataSettings.FileCreatedDate = col2Str
                    Case resManager.GetString(STRCONSTCOLUMN_1_CONTENT)
                        settingsMapping.MetadataSettings.FileCreatedDateOptions = SystemDateUpdateOptions.SetAsFixedValue
                        settingsMapping.MetadataSettings.FileCreatedDate = col2Str
                    ' With no recognised source, both the flag and the option say not to update,
                    ' while FileCreatedDate keeps its previous text.
                    Case Else
                        settingsMapping.MetadataSettings.ImportFileCreatedDate = False
                        settingsMapping.MetadataSettings.FileCreatedDateOptions = SystemDateUpdateOptions.DoNotUpdate
                End Select
                ' Written unconditionally, so the alternate date follows sub-item 3 whatever
                ' source was chosen.
                settingsMapping.MetadataSettings.AlternateFileCreatedDate = mappingCol
            Catch ex As Exception
                LogService.Current.WriteToLog(resManager.GetString(STRLOGCAT_EXTXPIMPORT), resManager.GetString(STRLOGACTION_SETUPDATEFILECRTDT), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Maps the discussion board last-updated date row to its option, value and import flag.
        ''' The same set-then-reset pattern as the other date rows keeps the flag in step with the
        ''' option.
        ''' </summary>
        Private Sub ApplyDiscussionBoardLastUpdatedDate()
            Try


                ' Sub-item 3 is read here as in the other rows, so a row with fewer than four
                ' sub-items fails before any setting is written.
                Dim lvItem As ListViewItem = Me.SettingsList.Items(ImportDiscussionBoardLastUpdatedDateIndex)
                Dim col1Str As String = lvItem.SubItems(1).Text
                Dim col2Str As String = lvItem.SubItems(2).Text
                Dim mappingCol As String = lvItem.SubItems(3).Text

                ' Set True first. Every recognised source below leaves it that way.
                settingsMapping.MetadataSettings.ImportDiscussionBoardLastUpdatedDate = True

                ' For this row, SQL is tested first, then XML, then fixed value.
                Select Case col1Str
                    Case resManager.GetString(STRCONSTCOLUMN_1_SQL)
                        settingsMapping.MetadataSettings.DiscussionBoardLastUpdatedDateOptions = SystemDateUpdateOptions.SQLMapping
                        settingsMapping.MetadataSettings.DiscussionBoardLastUpdatedDate = col2Str
                    Case resManager.GetString(STRCONSTCOLUMN_1_XML)
                        settingsMapping.MetadataSettings.DiscussionBoardLastUpdatedDateOptions = SystemDateUpdateOptions.ImportValuesFromContentAsPerXMLMapping
                        settingsMapping.MetadataSettings.DiscussionBoardLastUpdatedDate = col2Str
                    Case resManager.GetString(STRCONSTCOLUMN_1_CONTENT)
                        settingsMapping.MetadataSettings.DiscussionBoardLastUpdatedDateOptions = SystemDateUpdateOptions.SetAsFixedValue
                        settingsMapping.MetadataSettings.DiscussionBoardLastUpdatedDate = col2Str
                    ' Unrecognised source text ends with DoNotUpdate and the flag False. The
                    ' stored date text is not cleared.
                    Case Else
                        settingsMapping.MetadataSettings.DiscussionBoardLastUpdatedDateOptions = SystemDateUpdateOptions.DoNotUpdate
                        settingsMapping.MetadataSettings.ImportDiscussionBoardLastUpdatedDate = False
                End Select
            Catch ex As Exception
                LogService.Current.WriteToLog(resManager.GetString(STRLOGCAT_EXPIMPORT), resManager.GetString(STRLOGACTION_SETDISCBOARDDTTM), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Maps the file modified date row in the same way as the created date: the option and
        ''' value come from sub-items 1 and 2, the import flag comes from the match, and the
        ''' alternate comes from sub-item 3.
        ''' </summary>
        Private Sub ApplyFileModifiedDate()
            Try
                Dim lvItem As ListViewItem = Me.SettingsList.Items(ImportFileModifiedDateIndex)

                Dim col1Str As String = lvItem.SubItems(1).Text
                Dim col2Str As String = lvItem.SubItems(2).Text
                Dim mappingCol As String = lvItem.SubItems(3).Text

                ' The flag starts True and is reset only in Case Else, so for example a
                ' fixed-value row ends with the flag True, the option SetAsFixedValue and the date
                ' text from sub-item 2.
                settingsMapping.MetadataSettings.ImportFileModifiedDate = True
                Select Case col1Str
                    Case resManager.GetString(STRCONSTCOLUMN_1_XML)
                        settingsMapping.MetadataSettings.FileModifiedDateOptions = SystemDateUpdateOptions.ImportValuesFromContentAsPerXMLMapping
                        settingsMapping.MetadataSettings.FileModifiedDate = col2Str
                    Case resManager.GetString(STRCONSTCOLUMN_1_SQL)
                        settingsMapping.MetadataSettings.FileModifiedDateOptions = SystemDateUpdateOptions.SQLMapping
                        settingsMapping.MetadataSettings.FileModifiedDate = col2Str
                    Case resManager.GetString(STRCONSTCOLUMN_1_CONTENT)
                        settingsMapping.MetadataSettings.FileModifiedDateOptions = SystemDateUpdateOptions.SetAsFixedValue
                        settingsMapping.MetadataSettings.FileModifiedDate = col2Str
                    ' In this branch the option is written before the flag. The order makes no
                    ' difference because the Select commits both before the alternate is stored.
                    Case Else
                        settingsMapping.MetadataSettings.FileModifiedDateOptions = SystemDateUpdateOptions.DoNotUpdate
                        settingsMapping.MetadataSettings.ImportFileModifiedDate = False
                End Select
                ' Stored for every outcome of the Select.
                settingsMapping.MetadataSettings.AlternateFileModifiedDate = mappingCol
            Catch ex As Exception
                LogService.Current.WriteToLog(resManager.GetString(STRLOGCAT_EXTXPIMPORT), resManager.GetString(STRLOGACTION_SBCFLMDFDTTM), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Maps the file created-by row. Besides the user option and value, it stores an alternate
        ''' user and an alternate type, both taken from sub-item 3 (its text and its Tag).
        ''' </summary>
        Private Sub ApplyFileCreatedBy()
            Try
                Dim lvItem As ListViewItem = Me.SettingsList.Items(ImportFileCreatedBy)
                Dim col1Str As String = lvItem.SubItems(1).Text
                Dim col2Str As String = lvItem.SubItems(2).Text
                Dim mappingCol As String = lvItem.SubItems(3).Text
                ' CInt converts the Tag object directly. A Tag that cannot be converted throws
                ' here, before any MetadataSettings property is touched.
                Dim alternateTypeSelected As Integer = CInt(lvItem.SubItems(3).Tag)

                ' The created-by flag starts True and is cleared only when the source text matches
                ' none of the three resource strings.
                settingsMapping.MetadataSettings.ImportFileCreatedBy = True
                Select Case col1Str
                    Case resManager.GetString(STRCONSTCOLUMN_1_CONTENT)
                        settingsMapping.MetadataSettings.FileCreatedByOptions = SystemUserUpdateOptions.SetAsFixedValue
                        settingsMapping.MetadataSettings.FileCreatedBy = col2Str
                    Case resManager.GetString(STRCONSTCOLUMN_1_XML)
                        settingsMapping.MetadataSettings.FileCreatedByOptions = SystemUserUpdateOptions.ImportValuesFromContentAsPerXMLMapping
                        settingsMapping.MetadataSettings.FileCreatedBy = col2Str
                    Case resManager.GetString(STRCONSTCOLUMN_1_SQL)
                        settingsMapping.MetadataSettings.FileCreatedByOptions = SystemUserUpdateOptions.SQLMapping
                        settingsMapping.MetadataSettings.FileCreatedBy = col2Str
                    ' No recognised source gives DoNotUpdate with the flag False. FileCreatedBy
                    ' keeps its previous value.
                    Case Else
                        settingsMapping.MetadataSettings.ImportFileCreatedBy = False
                        settingsMapping.MetadataSettings.FileCreatedByOptions = SystemUserUpdateOptions.DoNotUpdate
                End Select
                ' The Tag is turned into a string and parsed as an integer, then cast to the
                ' alternate type enumeration. A Tag that does not parse throws here after the
                ' option and flag are already written. The alternate name on the next line is then
                ' skipped, and the Catch logs the error.
                settingsMapping.MetadataSettings.AlternateFileCreatedByType = CType(Integer.Parse(CStr(lvItem.SubItems(3).Tag)), AlternatevlaueType)
                settingsMapping.MetadataSettings.AlternateFileCreatedBy = mappingCol
            Catch ex As Exception
                LogService.Current.WriteToLog(resManager.GetString(STRLOGCAT_EXTXPIMPORT), resManager.GetString(STRLOGACTION_SIMPFILECRDBY), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Maps the file modified-by row with the same shape as the created-by row. The source
        ''' decides the option and flag, sub-item 2 gives the user value, and sub-item 3 gives the
        ''' alternate name and, through its Tag, the alternate type.
        ''' </summary>
        Private Sub ApplyFileModifiedBy()
            Try
                Dim lvItem As ListViewItem = Me.SettingsList.Items(ImportFileModifiedByIndex)
                Dim col1Str As String = lvItem.SubItems(1).Text
                Dim col2Str As String = lvItem.SubItems(2).Text
                Dim mappingCol As String = lvItem.SubItems(3).Text

                ' Set before matching, so it remains True for the three recognised sources.
                settingsMapping.MetadataSettings.ImportFileModifiedBy = True
                Select Case col1Str
                    Case resManager.GetString(STRCONSTCOLUMN_1_CONTENT)
                        settingsMapping.MetadataSettings.FileModifiedByOptions = SystemUserUpdateOptions.SetAsFixedValue
                        settingsMapping.MetadataSettings.FileModifiedBy = col2Str
                    Case resManager.GetString(STRCONSTCOLUMN_1_XML)
                        settingsMapping.MetadataSettings.FileModifiedByOptions = SystemUserUpdateOptions.ImportValuesFromContentAsPerXMLMapping
                        settingsMapping.MetadataSettings.FileModifiedBy = col2Str
                    Case resManager.GetString(STRCONSTCOLUMN_1_SQL)
                        settingsMapping.MetadataSettings.FileModifiedByOptions = SystemUserUpdateOptions.SQLMapping
                        settingsMapping.MetadataSettings.FileModifiedBy = col2Str
                    ' Unmatched source text switches the flag off and selects DoNotUpdate, leaving
                    ' FileModifiedBy as it was.
                    Case Else
                        settingsMapping.MetadataSettings.ImportFileModifiedBy = False
                        settingsMapping.MetadataSettings.FileModifiedByOptions = SystemUserUpdateOptions.DoNotUpdate
                End Select
                ' Parsing happens before the alternate name is stored, so a bad Tag leaves
                ' AlternateFileModifiedBy unchanged even though the option was already updated.
                settingsMapping.MetadataSettings.AlternateFileModifiedByType = CType(Integer.Parse(CStr(lvItem.SubItems(3).Tag)), AlternatevlaueType)
                settingsMapping.MetadataSettings.AlternateFileModifiedBy = mappingCol
            Catch ex As Exception
                LogService.Current.WriteToLog(resManager.GetString(STRLOGCAT_EXTXPIMPORT), resManager.GetString(STRLOGACTION_SIMPFILMDFIEDBY), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Maps the folder name row to FolderNameOption, FolderName and AlternateFolderName. It has
        ''' no import flag and no fallback option.
        ''' </summary>
        Private Sub ApplyFolderName()
            Try
                Dim lvItem As ListViewItem = Me.SettingsList.Items(ImportFolderNameIndex)
                Dim col1Str As String = lvItem.SubItems(1).Text
                Dim col2Str As String = lvItem.SubItems(2).Text
                Dim mappingCol As String = lvItem.SubItems(3).Text

                ' There is no Case Else. Unrecognised source text leaves both FolderNameOption and
                ' FolderName at their previous values rather than setting a no-update option.
                Select Case col1Str
                    Case resManager.GetString(STRCONSTCOLUMN_1_CONTENT)
                        settingsMapping.MetadataSettings.FolderNameOption = NameOptions.SetAsFixedValue
                        settingsMapping.MetadataSettings.FolderName = col2Str
                    Case resManager.GetString(STRCONSTCOLUMN_1_XML)
                        settingsMapping.MetadataSettings.FolderNameOption = NameOptions.ImportValuesFromContentAsPerXMLMapping
                        settingsMapping.MetadataSettings.FolderName = col2Str
                    Case resManager.GetString(STRCONSTCOLUMN_1_SQL)
                        settingsMapping.MetadataSettings.FolderNameOption = NameOptions.SQLMapping
                        settingsMapping.MetadataSettings.FolderName = col2Str
                End Select
                ' Runs whether or not a case matched, so the alternate folder name always tracks
                ' sub-item 3.
                settingsMapping.MetadataSettings.AlternateFolderName = mappingCol
            Catch ex As Exception
                LogService.Current.WriteToLog(resManager.GetString(STRLOGCAT_EXTXPIMPORT), resManager.GetString(STRLOGCAT_FLDNAME), ex.Message)
            End Try

        End Sub

        ''' <summary>
        ''' Maps the folder created date row, with the import flag following the match as in the
        ''' file date rows.
        ''' </summary>
        Private Sub ApplyFolderCreatedDate()
            Try
                Dim lvItem As ListViewItem = Me.SettingsList.Items(ImportFolderCreatedDateIndex)

                Dim col1Str As String = lvItem.SubItems(1).Text
                Dim col2Str As String = lvItem.SubItems(2).Text
                Dim mappingCol As String = lvItem.SubItems(3).Text

                settingsMapping.MetadataSettings.ImportFolderCreatedDate = True
                ' The order here is XML, fixed value, then SQL. As elsewhere, the first equal
                ' resource string decides the option.
                Select Case col1Str
                    Case resManager.GetString(STRCONSTCOLUMN_1_XML)
                        settingsMapping.MetadataSettings.FolderCreatedDateOptions = SystemDateUpdateOptions.ImportValuesFromContentAsPerXMLMapping
                        settingsMapping.MetadataSettings.FolderCreatedDate = col2Str
                    Case resManager.GetString(STRCONSTCOLUMN_1_CONTENT)
                        settingsMapping.MetadataSettings.FolderCreatedDateOptions = SystemDateUpdateOptions.SetAsFixedValue
                        settingsMapping.MetadataSettings.FolderCreatedDate = col2Str
                    Case resManager.GetString(STRCONSTCOLUMN_1_SQL)
                        settingsMapping.MetadataSettings.FolderCreatedDateOptions = SystemDateUpdateOptions.SQLMapping
                        settingsMapping.MetadataSettings.FolderCreatedDate = col2Str
                    ' The fallback clears ImportFolderCreatedDate and sets DoNotUpdate.
                    ' FolderCreatedDate is not reset.
                    Case Else
                        settingsMapping.MetadataSettings.ImportFolderCreatedDate = False
                        settingsMapping.MetadataSettings.FolderCreatedDateOptions = SystemDateUpdateOptions.DoNotUpdate

                End Select
                ' Stored after the Select for every outcome.
                settingsMapping.MetadataSettings.AlternateFolderCreatedDate = mappingCol
            Catch ex As Exception
                LogService.Current.WriteToLog(resManager.GetString(STRLOGCAT_EXTXPIMPORT), resManager.GetString(STRLOGACTION_SETFLDCRDT), ex.Message)
            End Try

        End Sub

        ''' <summary>
        ''' Maps the folder modified date row using the same flag pattern as the other date rows:
        ''' True first, False only when no source matches.
        ''' </summary>
        Private Sub ApplyFolderModifiedDate()
            Try
                Dim lvItem As ListViewItem = Me.SettingsList.Items(ImportFolderModifiedDateIndex)
                Dim col1Str As String = lvItem.SubItems(1).Text
                Dim col2Str As String = lvItem.SubItems(2).Text
                Dim mappingCol As String = lvItem.SubItems(3).Text

                settingsMapping.MetadataSettings.ImportFolderModifiedDate = True
                Select Case col1Str
                    Case resManager.GetString(STRCONSTCOLUMN_1_XML)
                        settingsMapping.MetadataSettings.FolderModifiedDateOptions = SystemDateUpdateOptions.ImportValuesFromContentAsPerXMLMapping
                        settingsMapping.MetadataSettings.FolderModifiedDate = col2Str
                    Case resManager.GetString(STRCONSTCOLUMN_1_CONTENT)
                        settingsMapping.MetadataSettings.FolderModifiedDateOptions = SystemDateUpdateOptions.SetAsFixedValue
                        settingsMapping.MetadataSettings.FolderModifiedDate = col2Str
                    Case resManager.GetString(STRCONSTCOLUMN_1_SQL)
                        settingsMapping.MetadataSettings.FolderModifiedDateOptions = SystemDateUpdateOptions.SQLMapping
                        settingsMapping.MetadataSettings.FolderModifiedDate = col2Str
                    ' With no match, the option becomes DoNotUpdate and the flag is cleared. The
                    ' previous FolderModifiedDate text is kept.
                    Case Else
                        settingsMapping.MetadataSettings.FolderModifiedDateOptions = SystemDateUpdateOptions.DoNotUpdate
                        settingsMapping.MetadataSettings.ImportFolderModifiedDate = False
                End Select
                ' Always written from sub-item 3 once the Select finishes.
                settingsMapping.MetadataSettings.AlternateFolderModifiedDate = mappingCol
            Catch ex As Exception
                LogService.Current.WriteToLog(resManager.GetString(STRLOGCAT_EXTXPIMPORT), resManager.GetString(STRLOGACTION_SETFLDMDFDATE), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Maps the folder created-by row. Like the file user rows, it takes the alternate type
        ''' from sub-item 3's Tag and the alternate name from sub-item 3's text.
        ''' </summary>
        Private Sub ApplyFolderCreatedBy()
            Try
                Dim lvItem As ListViewItem = Me.SettingsList.Items(ImportFolderCreatedByIndex)
                Dim col1Str As String = lvItem.SubItems(1).Text
                Dim col2Str As String = lvItem.SubItems(2).Text
                Dim mappingCol As String = lvItem.SubItems(3).Text

                ' Begins True and is switched off only by the Case Else branch below.
                settingsMapping.MetadataSettings.ImportFolderCreatedBy = True
                Select Case col1Str
                    Case resManager.GetString(STRCONSTCOLUMN_1_CONTENT)
                        settingsMapping.MetadataSettings.FolderCreatedByOptions = SystemUserUpdateOptions.SetAsFixedValue
                        settingsMapping.MetadataSettings.FolderCreatedBy = col2Str
                    Case resManager.GetString(STRCONSTCOLUMN_1_XML)
                        settingsMapping.MetadataSettings.FolderCreatedByOptions = SystemUserUpdateOptions.ImportValuesFromContentAsPerXMLMapping
                        settingsMapping.MetadataSettings.FolderCreatedBy = col2Str
                    Case resManager.GetString(STRCONSTCOLUMN_1_SQL)
                        settingsMapping.MetadataSettings.FolderCreatedByOptions = SystemUserUpdateOptions.SQLMapping
                        settingsMapping.MetadataSettings.FolderCreatedBy = col2Str
                    ' Unrecognised source text gives DoNotUpdate with the flag False.
                    ' FolderCreatedBy is left unchanged.
                    Case Else
                        settingsMapping.MetadataSettings.ImportFolderCreatedBy = False
                        settingsMapping.MetadataSettings.FolderCreatedByOptions = SystemUserUpdateOptions.DoNotUpdate
                End Select
                ' A Tag that is not an integer string throws here. AlternateFolderCreatedBy is
                ' then not written, and the Catch logs the message.
                settingsMapping.MetadataSettings.AlternateFolderCreatedByType = CType(Integer.Parse(CStr(lvItem.SubItems(3).Tag)), AlternatevlaueType)
                settingsMapping.MetadataSettings.AlternateFolderCreatedBy = mappingCol
            Catch ex As Exception
                LogService.Current.WriteToLog(resManager.GetString(STRLOGCAT_EXTXPIMPORT), resManager.GetString(STRLOGACTION_SETFLDCRTBY), ex.Message)
            End Try

        End Sub

        ''' <summary>
        ''' Maps the folder modified-by row. It follows the same source matching, flag handling and
        ''' Tag-based alternate type as the folder created-by row.
        ''' </summary>
        Private Sub ApplyFolderModifiedBy()
            Try
                Dim lvItem As ListViewItem = Me.SettingsList.Items(ImportFolderModifiedByIndex)
                Dim col1Str As String = lvItem.SubItems(1).Text
                Dim col2Str As String = lvItem.SubItems(2).Text
                Dim mappingCol As String = lvItem.SubItems(3).Text

                ' Set True before the Select, so a recognised source needs no further flag
                ' assignment.
                settingsMapping.MetadataSettings.ImportFolderModifiedBy = True
                Select Case col1Str
                    Case resManager.GetString(STRCONSTCOLUMN_1_CONTENT)
                        settingsMapping.MetadataSettings.FolderModifiedByOptions = SystemUserUpdateOptions.SetAsFixedValue
                        settingsMapping.MetadataSettings.FolderModifiedBy = col2Str
                    Case resManager.GetString(STRCONSTCOLUMN_1_XML)
                        settingsMapping.MetadataSettings.FolderModifiedByOptions = SystemUserUpdateOptions.ImportValuesFromContentAsPerXMLMapping
                        settingsMapping.MetadataSettings.FolderModifiedBy = col2Str
                    Case resManager.GetString(STRCONSTCOLUMN_1_SQL)
                        settingsMapping.MetadataSettings.FolderModifiedByOptions = SystemUserUpdateOptions.SQLMapping
                        settingsMapping.MetadataSettings.FolderModifiedBy = col2Str
                    ' Unmatched text clears the flag and selects DoNotUpdate. The stored user text
                    ' stays as it was.
                    Case Else
                        settingsMapping.MetadataSettings.ImportFolderModifiedBy = False
                        settingsMapping.MetadataSettings.FolderModifiedByOptions = SystemUserUpdateOptions.DoNotUpdate
                End Select
                ' The parse comes before the alternate name, so a parse failure leaves the option
                ' updated but AlternateFolderModifiedBy unchanged.
                settingsMapping.MetadataSettings.AlternateFolderModifiedByType = CType(Integer.Parse(CStr(lvItem.SubItems(3).Tag)), AlternatevlaueType)
                settingsMapping.MetadataSettings.AlternateFolderModifiedBy = mappingCol
            Catch ex As Exception
                LogService.Current.WriteToLog(resManager.GetString(STRLOGCAT_EXTXPIMPORT), resManager.GetString(STRLOGACTION_SBCFLMODDBY), ex.Message)
            End Try
        End Sub
        ''' <summary>
        ''' Maps the folder content type row in the same way as the file content type row, writing
        ''' FolderContentTypeOption, FolderContentType and AlternateFolderContentType.
        ''' </summary>
        Private Sub ApplyFolderContentType()
            Try
                Dim lvItem As ListViewItem = Me.SettingsList.Items(ImportFolderContentTypeIndex)
                Dim col1Str As String = lvItem.SubItems(1).Text
                Dim col2Str As String = lvItem.SubItems(2).Text
                Dim mappingCol As String = lvItem.SubItems(3).Text

                Select Case col1Str
                    Case resManager.GetString(STRCONSTCOLUMN_1_CONTENT)
                        settingsMapping.MetadataSettings.FolderContentTypeOption = ContentTypeOptions.FixedValue
                        settingsMapping.MetadataSettings.FolderContentType = col2Str
                    Case resManager.GetString(STRCONSTCOLUMN_1_XML)
                        settingsMapping.MetadataSettings.FolderContentTypeOption = ContentTypeOptions.ImportValuesFromContentAsPerXMLMapping
                        settingsMapping.MetadataSettings.FolderContentType = col2Str
                    Case resManager.GetString(STRCONSTCOLUMN_1_SQL)
                        settingsMapping.MetadataSettings.FolderContentTypeOption = ContentTypeOptions.SQLMapping
                        settingsMapping.MetadataSettings.FolderContentType = col2Str
                    ' No recognised source selects DoNotUpdate without touching FolderContentType,
                    ' so an earlier value remains stored.
                    Case Else
                        settingsMapping.MetadataSettings.FolderContentTypeOption = ContentTypeOptions.DoNotUpdate
                End Select
                ' Set for every outcome once the row has been read.
                settingsMapping.MetadataSettings.AlternateFolderContentType = mappingCol
            Catch ex As Exception
                LogService.Current.WriteToLog(resManager.GetString(STRLOGCAT_EXTXPIMPORT), resManager.GetString(STRLOGACTION_SETFLDCNTTYP), ex.Message)
            End Try

        End Sub

#End Region

    End Class
End Namespace
