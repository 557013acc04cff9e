' Copies the wizard's file-metadata mappings from ItemsToMapListView into the shared
' DocumentMetadata.MetadataSettings, with one method per system field. Each method finds its row
' by a resource-string key and reads three subitems: subitem 1 is the chosen option text, subitem
' 2 the value and subitem 3 the alternate element name. It turns the option text into an enum
' member and stores it with the value and the element name. A missing row leaves the settings
' unchanged, and exceptions are logged rather than rethrown, so one failing field does not stop
' the others.
Imports Pelvera.DocKIT
Imports Pelvera.DocKIT.Controls
Imports Pelvera.Windows.Application.Logging

Namespace MappingWizard
Partial Public Class MappingWizardForm
    Inherits System.Windows.Forms.Form

#Region "Methods"

#Region "Mapping"

    ''' <summary>
    ''' Sets the file-modified-date options, value and alternate element from the row keyed by
    ''' FileModifiedDateKey. The outer Try covers the key lookup and the inner Try covers reading
    ''' and mapping the row, so the two log messages show which stage failed.
    ''' </summary>
    Private Sub ApplyFileModifiedDate()
        Try

            Dim nIndexOfColumn As Integer
            Dim sElementName As String
            ' ListView's IndexOfKey returns -1 when no item carries this key, and the If below
            ' treats that as "field not mapped".
            nIndexOfColumn = Me.ItemsToMapListView.Items.IndexOfKey(TaskWizard.ResourceStrings.FileModifiedDateKey())
            Try

                If nIndexOfColumn <> -1 Then
                    Dim colItem As ListViewItem = Me.ItemsToMapListView.Items(nIndexOfColumn)
                    ' All three subitems are read before any setting is written. A row with fewer
                    ' than four subitems throws here into the inner catch and leaves every
                    ' modified-date setting as it was.
                    Dim sColumnName As String = colItem.SubItems(1).Text
                    Dim sValue As String = colItem.SubItems(2).Text
                    sElementName = colItem.SubItems(3).Text
                    ' The import flag is raised first and only the Case Else branch lowers it
                    ' again, so it ends up True exactly when the option text matches one of the
                    ' five known options.
                    DocumentMetadata.MetadataSettings.ImportFileModifiedDate = True
                    ' The case expressions are resource-string calls compared in order, and the
                    ' first option text that matches picks the date option. For example, text
                    ' equal to UseValueInCsvFileOption() selects UseValuesInCSVFile and keeps the
                    ' subitem-2 text as FileModifiedDate.
                    Select Case sColumnName
                        Case TaskWizard.ResourceStrings.DocumentValueOption()
                            DocumentMetadata.MetadataSettings.FileModifiedDateOptions = MetadataSystemDateUpdateOptions.MapColumn
                            DocumentMetadata.MetadataSettings.FileModifiedDate = sValue
                        Case TaskWizard.ResourceStrings.PictureValueOption()
                            DocumentMetadata.MetadataSettings.FileModifiedDateOptions = MetadataSystemDateUpdateOptions.SystemDate_dd_MM_yyyy
                            DocumentMetadata.MetadataSettings.FileModifiedDate = sValue
                        Case TaskWizard.ResourceStrings.SharePointValueOption()
                            DocumentMetadata.MetadataSettings.FileModifiedDateOptions = MetadataSystemDateUpdateOptions.SystemDate_MM_dd_yyyy
                            DocumentMetadata.MetadataSettings.FileModifiedDate = sValue
                        Case TaskWizard.ResourceStrings.UseValueInCsvFileOption()
                            DocumentMetadata.MetadataSettings.FileModifiedDateOptions = MetadataSystemDateUpdateOptions.UseValuesInCSVFile
                            DocumentMetadata.MetadataSettings.FileModifiedDate = sValue
                        Case TaskWizard.ResourceStrings.CamlFieldValueOption()
                            DocumentMetadata.MetadataSettings.FileModifiedDateOptions = MetadataSystemDateUpdateOptions.SystemDate_yyyy_MM_dd
                            DocumentMetadata.MetadataSettings.FileModifiedDate = sValue
                        ' Unrecognised or empty option text turns the import off and blanks the
                        ' stored date, so settings left from an earlier mapping are not carried
                        ' over.
                        Case Else
                            DocumentMetadata.MetadataSettings.FileModifiedDateOptions = MetadataSystemDateUpdateOptions.None
                            DocumentMetadata.MetadataSettings.ImportFileModifiedDate = False
                            DocumentMetadata.MetadataSettings.FileModifiedDate = ""
                    End Select
                    ' This runs after the Select for every found row, including the Case Else
                    ' path, so the alternate element name is stored even when the import flag has
                    ' just been cleared.
                    DocumentMetadata.MetadataSettings.AlternateFileModifiedDate = sElementName
                End If
            Catch ex As Exception
                ' Only ex.Message goes to the log under the shared log section. Settings assigned
                ' before the failure keep their new values.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(TaskWizard.ResourceStrings.LogSection(), TaskWizard.ResourceStrings.ModifiedDateMappingError(), ex.Message)
            End Try
        Catch ex As Exception
            ' Reached only when the key lookup itself throws, because everything after it sits
            ' inside the inner Try.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(TaskWizard.ResourceStrings.LogSection(), TaskWizard.ResourceStrings.ModifiedDateError(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Maps the row keyed by FileCreatedByKey onto the created-by user options. Unlike the date
    ''' mapping, it also records an integer type read from the Tag of subitem 3.
    ''' </summary>
    Private Sub ApplyFileCreatedBy()
        Try
            Dim nIndexOfColumn As Integer
            Dim nType As Integer
            Dim sElementName As String
            nIndexOfColumn = Me.ItemsToMapListView.Items.IndexOfKey(TaskWizard.ResourceStrings.FileCreatedByKey())
            Try
                If nIndexOfColumn <> -1 Then
                    Dim colItem As ListViewItem = Me.ItemsToMapListView.Items(nIndexOfColumn)
                    Dim sColumnName As String = colItem.SubItems(1).Text
                    Dim sValue As String = colItem.SubItems(2).Text
                    sElementName = colItem.SubItems(3).Text
                    ' The Tag is an Object and is converted to Integer implicitly here, before any
                    ' setting is written. A Tag holding non-numeric text therefore throws into the
                    ' inner catch and leaves every created-by setting untouched.
                    nType = colItem.SubItems(3).Tag
                    ' As with the modified date, this flag stays True only for a recognised
                    ' option, because Case Else sets it back to False.
                    DocumentMetadata.MetadataSettings.ImportFileCreatedBy = True
                    ' The option text picks how the user is identified. For example,
                    ' SharePointValueOption() selects User_EmailName and CamlFieldValueOption()
                    ' selects User_Loginname, and in each case the subitem-2 text is stored as
                    ' FileCreatedBy.
                    Select Case sColumnName
                        Case TaskWizard.ResourceStrings.UseValueInCsvFileOption()
                            DocumentMetadata.MetadataSettings.FileCreatedByOptions = MetadataSystemUserUpdateOptions.UseValueInCSVFile
                            DocumentMetadata.MetadataSettings.FileCreatedBy = sValue
                        Case TaskWizard.ResourceStrings.DocumentValueOption()
                            DocumentMetadata.MetadataSettings.FileCreatedByOptions = MetadataSystemUserUpdateOptions.User_Displayname
                            DocumentMetadata.MetadataSettings.FileCreatedBy = sValue
                        Case TaskWizard.ResourceStrings.PictureValueOption()
                            DocumentMetadata.MetadataSettings.FileCreatedByOptions = MetadataSystemUserUpdateOptions.User_Fullname
                            DocumentMetadata.MetadataSettings.FileCreatedBy = sValue
                        Case TaskWizard.ResourceStrings.SharePointValueOption()
                            DocumentMetadata.MetadataSettings.FileCreatedByOptions = MetadataSystemUserUpdateOptions.User_EmailName
                            DocumentMetadata.MetadataSettings.FileCreatedBy = sValue
                        Case TaskWizard.ResourceStrings.CamlFieldValueOption()
                            DocumentMetadata.MetadataSettings.FileCreatedByOptions = MetadataSystemUserUpdateOptions.User_Loginname
                            DocumentMetadata.MetadataSettings.FileCreatedBy = sValue
                        ' Any other option text disables the created-by import and clears both the
                        ' option and the stored user text.
                        Case Else
                            DocumentMetadata.MetadataSettings.ImportFileCreatedBy = False
                            DocumentMetadata.MetadataSettings.FileCreatedByOptions = MetadataSystemUserUpdateOptions.None
                            DocumentMetadata.MetadataSettings.FileCreatedBy = ""
                    End Select
                    ' The Tag is parsed again here to store the alternate type. If this throws,
                    ' the option and value above are already saved, but AlternateFileCreatedBy on
                    ' the next line is not.
                    DocumentMetadata.MetadataSettings.AlternateFileCreatedByType = Integer.Parse(colItem.SubItems(3).Tag)
                    DocumentMetadata.MetadataSettings.AlternateFileCreatedBy = sElementName
                End If
            Catch ex As Exception
                ' This logs failures while reading or mapping the created-by row, including a Tag
                ' that is not a number.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(TaskWizard.ResourceStrings.LogSection(), TaskWizard.ResourceStrings.CreatedByMappingError(), ex.Message)
            End Try
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(TaskWizard.ResourceStrings.LogSection(), TaskWizard.ResourceStrings.CreatedByError(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors the created-by mapping for the row keyed by FileModifiedByKey and writes to the
    ''' ModifiedBy settings. It uses the same option-to-enum table.
    ''' </summary>
    Private Sub ApplyFileModifiedBy()
        Try

            Dim nIndexOfColumn As Integer
            Dim sElementName As String
            nIndexOfColumn = Me.ItemsToMapListView.Items.IndexOfKey(TaskWizard.ResourceStrings.FileModifiedByKey())
            Try

                If nIndexOfColumn <> -1 Then
                    Dim colItem As ListViewItem = Me.ItemsToMapListView.Items(nIndexOfColumn)
                    Dim sColumnName As String = colItem.SubItems(1).Text
                    Dim sValue As String = colItem.SubItems(2).Text
                    sElementName = colItem.SubItems(3).Text

                    ' ImportFileModifiedBy stays True only when one of the five options matches.
                    ' The Case Else branch below resets it.
                    DocumentMetadata.MetadataSettings.ImportFileModifiedBy = True
                    Select Case sColumnName
                        Case TaskWizard.ResourceStrings.UseValueInCsvFileOption()
                            DocumentMetadata.MetadataSettings.FileModifiedByOptions = MetadataSystemUserUpdateOptions.UseValueInCSVFile
                            DocumentMetadata.MetadataSettings.FileModifiedBy = sValue
                        Case TaskWizard.ResourceStrings.DocumentValueOption()
                            DocumentMetadata.MetadataSettings.FileModifiedByOptions = MetadataSystemUserUpdateOptions.User_Displayname
                            DocumentMetadata.MetadataSettings.FileModifiedBy = sValue
                        Case TaskWizard.ResourceStrings.PictureValueOption()
                            DocumentMetadata.MetadataSettings.FileModifiedByOptions = MetadataSystemUserUpdateOptions.User_Fullname
                            DocumentMetadata.MetadataSettings.FileModifiedBy = sValue
                        Case TaskWizard.ResourceStrings.SharePointValueOption()
                            DocumentMetadata.MetadataSettings.FileModifiedByOptions = MetadataSystemUserUpdateOptions.User_EmailName
                            DocumentMetadata.MetadataSettings.FileModifiedBy = sValue
                        Case TaskWizard.ResourceStrings.CamlFieldValueOption()
                            DocumentMetadata.MetadataSettings.FileModifiedByOptions = MetadataSystemUserUpdateOptions.User_Loginname
                            DocumentMetadata.MetadataSettings.FileModifiedBy = sValue
                        ' Unknown option text turns off the modified-by import and blanks the user
                        ' value.
                        Case Else
                            DocumentMetadata.MetadataSettings.ImportFileModifiedBy = False
                            DocumentMetadata.MetadataSettings.FileModifiedByOptions = MetadataSystemUserUpdateOptions.None
                            DocumentMetadata.MetadataSettings.FileModifiedBy = ""
                    End Select
                    ' This is the only place the Tag is converted in this method. A Tag that is
                    ' not numeric throws after the option and value are stored, so
                    ' AlternateFileModifiedBy keeps its earlier value.
                    DocumentMetadata.MetadataSettings.AlternateFileModifiedByType = Integer.Parse(colItem.SubItems(3).Tag)
                    DocumentMetadata.MetadataSettings.AlternateFileModifiedBy = sElementName
                End If
            Catch ex As Exception
                ' Failures in the modified-by row, such as missing subitems or an unparsable Tag,
                ' are logged here and not passed to the caller.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(TaskWizard.ResourceStrings.LogSection(), TaskWizard.ResourceStrings.ModifiedByMappingError(), ex.Message)
            End Try
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(TaskWizard.ResourceStrings.LogSection(), TaskWizard.ResourceStrings.ModifiedByError(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Maps the row keyed by FileContentTypeKey onto FileContentTypeOption and FileContentType. No
    ''' import flag is involved, so "not imported" is expressed only by the None option.
    ''' </summary>
    Private Sub ApplyFileContentType()
        Try

            Dim nIndexOfColumn As Integer
            Dim sElementName As String
            nIndexOfColumn = Me.ItemsToMapListView.Items.IndexOfKey(TaskWizard.ResourceStrings.FileContentTypeKey())
            Try

                If nIndexOfColumn <> -1 Then
                    Dim colItem As ListViewItem = Me.ItemsToMapListView.Items(nIndexOfColumn)
                    Dim sColumnName As String = colItem.SubItems(1).Text
                    Dim sValue As String = colItem.SubItems(2).Text
                    sElementName = colItem.SubItems(3).Text


                    ' The option text selects where the content type comes from. For example,
                    ' PictureValueOption() gives ContentType_Picture and DocumentValueOption()
                    ' gives ContentType_Document, and the subitem-2 text is kept as
                    ' FileContentType.
                    Select Case sColumnName
                        Case TaskWizard.ResourceStrings.UseValueInCsvFileOption()
                            DocumentMetadata.MetadataSettings.FileContentTypeOption = MetadataContentTypeOptions.UseValueInCSVFile
                            DocumentMetadata.MetadataSettings.FileContentType = sValue
                        Case TaskWizard.ResourceStrings.SharePointValueOption()
                            DocumentMetadata.MetadataSettings.FileContentTypeOption = MetadataContentTypeOptions.ContentType_SharePointValue
                            DocumentMetadata.MetadataSettings.FileContentType = sValue
                        Case TaskWizard.ResourceStrings.CamlFieldValueOption()
                            DocumentMetadata.MetadataSettings.FileContentTypeOption = MetadataContentTypeOptions.ContentType_ValueInCamlfield
                            DocumentMetadata.MetadataSettings.FileContentType = sValue
                        Case TaskWizard.ResourceStrings.DocumentValueOption()
                            DocumentMetadata.MetadataSettings.FileContentTypeOption = MetadataContentTypeOptions.ContentType_Document
                            DocumentMetadata.MetadataSettings.FileContentType = sValue
                        Case TaskWizard.ResourceStrings.PictureValueOption()
                            DocumentMetadata.MetadataSettings.FileContentTypeOption = MetadataContentTypeOptions.ContentType_Picture
                            DocumentMetadata.MetadataSettings.FileContentType = sValue
                        ' Unmatched option text sets the content type option to None and clears
                        ' the stored value.
                        Case Else
                            DocumentMetadata.MetadataSettings.FileContentTypeOption = MetadataContentTypeOptions.None
                            DocumentMetadata.MetadataSettings.FileContentType = ""
                    End Select
                    ' The alternate element name is written for every found row, whichever branch
                    ' ran.
                    DocumentMetadata.MetadataSettings.AlternateFileContentType = sElementName
                End If
            Catch ex As Exception
                ' The error is logged with the content-type mapping message. Unlike the other
                ' methods, the outer catch below writes no log entry.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(TaskWizard.ResourceStrings.LogSection(), TaskWizard.ResourceStrings.ContentTypeMappingError(), ex.Message)
            End Try
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Maps the approval-status row and then, nested inside it, the approver-comments row. Approver
    ''' comments are therefore applied only when an approval-status row exists.
    ''' </summary>
    Private Sub ApplyContentApprovalStatus()
        Try

            Dim nIndexOfColumn As Integer
            Dim sElementName As String
            Dim nIndexOfApproverComments As Integer
            Dim status As MetadataContentApprovalStatusOptions
            ' The approval-status row is looked up first. If its key is absent, the
            ' approver-comments lookup further down never runs.
            nIndexOfColumn = Me.ItemsToMapListView.Items.IndexOfKey(TaskWizard.ResourceStrings.ContentApprovalStatusKey())
            Try
                If nIndexOfColumn <> -1 Then
                    Dim colItem As ListViewItem = Me.ItemsToMapListView.Items(nIndexOfColumn)
                    Dim sColumnName As String = colItem.SubItems(1).Text
                    Dim sValue As String = colItem.SubItems(2).Text
                    sElementName = colItem.SubItems(3).Text
                    ' No_Change is the starting value, but FileContentApprovalStatus is assigned
                    ' only inside the branches of the Select.
                    status = MetadataContentApprovalStatusOptions.No_Change

                    Select Case sColumnName
                        Case TaskWizard.ResourceStrings.UseValueInCsvFileOption()
                            ' A CSV value equal to ApprovedStatusText(), ignoring case under the
                            ' invariant culture, is swapped for ApprovedStatusValue() so the
                            ' Enum.Parse below can read it. For example, "approved" and "APPROVED"
                            ' are treated the same when that text matches.
                            If String.Equals(sValue, TaskWizard.ResourceStrings.ApprovedStatusText(), StringComparison.InvariantCultureIgnoreCase) Then
                                sValue = TaskWizard.ResourceStrings.ApprovedStatusValue()
                            End If
                            ' Enum.Parse is case-sensitive here and accepts an enum member name or
                            ' a numeric string. Empty or unknown text throws into the inner catch,
                            ' so the alternate element and the approver comments are then skipped.
                            status = [Enum].Parse(GetType(MetadataContentApprovalStatusOptions), sValue)
                            DocumentMetadata.MetadataSettings.FileContentApprovalStatus = status

                        ' For the SharePoint, picture, document and CAML options, the subitem-2
                        ' text is stored as a column name, not parsed as a status.
                        Case TaskWizard.ResourceStrings.SharePointValueOption()
                            DocumentMetadata.MetadataSettings.FileContentApprovalStatus = MetadataContentApprovalStatusOptions.ContentApprovalsStatus_SharePointValue
                            DocumentMetadata.MetadataSettings.FileContentApprovalStatusColumnName = sValue

                        Case TaskWizard.ResourceStrings.PictureValueOption()
                            DocumentMetadata.MetadataSettings.FileContentApprovalStatus = MetadataContentApprovalStatusOptions.ContentApprovalsStatus_Picture_SharePointValue
                            DocumentMetadata.MetadataSettings.FileContentApprovalStatusColumnName = sValue
                        Case TaskWizard.ResourceStrings.DocumentValueOption()
                            DocumentMetadata.MetadataSettings.FileContentApprovalStatus = MetadataContentApprovalStatusOptions.ContentApprovalsStatus_Document_SharePointValue
                            DocumentMetadata.MetadataSettings.FileContentApprovalStatusColumnName = sValue
                        Case TaskWizard.ResourceStrings.CamlFieldValueOption()
                            DocumentMetadata.MetadataSettings.FileContentApprovalStatus = MetadataContentApprovalStatusOptions.ContentApprovalsStatus_ValueInCamlField
                            DocumentMetadata.MetadataSettings.FileContentApprovalStatusColumnName = sValue
                        ' Unknown option text falls back to No_Change, but
                        ' FileContentApprovalStatusColumnName keeps whatever it held before.
                        Case Else
                            DocumentMetadata.MetadataSettings.FileContentApprovalStatus = MetadataContentApprovalStatusOptions.No_Change
                    End Select
                    ' This is stored after the status, so an Enum.Parse failure above leaves the
                    ' previous alternate element in place.
                    DocumentMetadata.MetadataSettings.AlternateFileContentApprovalStatus = sElementName
                    ' Approver comments have their own Try, so a bad comments row is logged under
                    ' its own message and does not undo the status already saved.
                    Try
                        nIndexOfApproverComments = Me.ItemsToMapListView.Items.IndexOfKey(TaskWizard.ResourceStrings.ApproverCommentsKey())
                        ' A missing approver-comments key simply leaves the comment settings as
                        ' they were.
                        If nIndexOfApproverComments <> -1 Then
                            Dim ApproverCommentItem As ListViewItem = Me.ItemsToMapListView.Items(nIndexOfApproverComments)
                            Dim sApproverCommentColumnName As String = ApproverCommentItem.SubItems(1).Text
                            Dim sApproverComment As String = ApproverCommentItem.SubItems(2).Text
                            Dim sApproverCommentElementname As String = ApproverCommentItem.SubItems(3).Text
                            ' The comments row uses the same option texts as the status. Each
                            ' match sets FileApproverCommentsOption and keeps the subitem-2 text
                            ' as the comment.
                            Select Case sApproverCommentColumnName
                                Case TaskWizard.ResourceStrings.UseValueInCsvFileOption()
                                    DocumentMetadata.MetadataSettings.FileApproverCommentsOption = MetadataApproverCommentOptions.UseValueInCSVFile
                                    DocumentMetadata.MetadataSettings.FileContentApprovalStatusComment = sApproverComment
                                Case TaskWizard.ResourceStrings.SharePointValueOption()
                                    DocumentMetadata.MetadataSettings.FileApproverCommentsOption = MetadataApproverCommentOptions.SharePointValue
                                    DocumentMetadata.MetadataSettings.FileContentApprovalStatusComment = sApproverComment
                                Case TaskWizard.ResourceStrings.CamlFieldValueOption()
                                    DocumentMetadata.MetadataSettings.FileApproverCommentsOption = MetadataApproverCommentOptions.ValueInCamlField
                                    DocumentMetadata.MetadataSettings.FileContentApprovalStatusComment = sApproverComment
                                Case TaskWizard.ResourceStrings.DocumentValueOption()
                                    DocumentMetadata.MetadataSettings.FileApproverCommentsOption = MetadataApproverCommentOptions.ContentApprovalsStatus_Document_SharePointValue
                                    DocumentMetadata.MetadataSettings.FileContentApprovalStatusComment = sApproverComment
                                Case TaskWizard.ResourceStrings.PictureValueOption()
                                    DocumentMetadata.MetadataSettings.FileApproverCommentsOption = MetadataApproverCommentOptions.ContentApprovalsStatus_Picture_SharePointValue
                                    DocumentMetadata.MetadataSettings.FileContentApprovalStatusComment = sApproverComment
                                ' For unknown option text only the comment is blanked, and
                                ' FileApproverCommentsOption keeps its previous value.
                                Case Else
                                    DocumentMetadata.MetadataSettings.FileContentApprovalStatusComment = ""
                            End Select
                            ' The comments row's own element name (its subitem 3) is stored even
                            ' when the Case Else branch ran.
                            DocumentMetadata.MetadataSettings.AlternateFileContentApprovalStatusComment = sApproverCommentElementname
                        End If
                    Catch ex As Exception
                        ' Failures in the approver-comments row are logged here, separately from
                        ' the status mapping.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(TaskWizard.ResourceStrings.LogSection(), TaskWizard.ResourceStrings.ApproverCommentsMappingError(), ex.Message)
                    End Try
                End If
            Catch ex As Exception
                ' Failures while reading the status row or parsing a CSV status are logged here.
                ' Any exception from the nested comments block was already caught and does not
                ' reach this handler.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(TaskWizard.ResourceStrings.LogSection(), TaskWizard.ResourceStrings.ApprovalStatusMappingError(), ex.Message)
            End Try
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(TaskWizard.ResourceStrings.LogSection(), TaskWizard.ResourceStrings.ApprovalStatusError(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Maps the row keyed by CheckInCommentsKey onto CheckInCommentOption and CheckInComments,
    ''' using the same lookup, read and select pattern as the other fields.
    ''' </summary>
    Private Sub ApplyCheckInComments()
        Try

            Dim nIndexOfColumn As Integer
            Dim sElementName As String
            nIndexOfColumn = Me.ItemsToMapListView.Items.IndexOfKey(TaskWizard.ResourceStrings.CheckInCommentsKey())
            Try

                If nIndexOfColumn <> -1 Then
                    Dim colItem As ListViewItem = Me.ItemsToMapListView.Items(nIndexOfColumn)
                    Dim sColumnName As String = colItem.SubItems(1).Text
                    Dim sValue As String = colItem.SubItems(2).Text
                    'Setting properties for alternate value
                    sElementName = colItem.SubItems(3).Text

                    ' The option text picks the check-in comment source. For example,
                    ' DocumentValueOption() gives SystemValue and CamlFieldValueOption() gives
                    ' SharePointValueInCamlField, and the subitem-2 text is kept as
                    ' CheckInComments.
                    Select Case sColumnName
                        Case TaskWizard.ResourceStrings.DocumentValueOption()
                            DocumentMetadata.MetadataSettings.CheckInCommentOption = MetadataCheckInCommentOptions.SystemValue
                            DocumentMetadata.MetadataSettings.CheckInComments = sValue
                        Case TaskWizard.ResourceStrings.PictureValueOption()
                            DocumentMetadata.MetadataSettings.CheckInCommentOption = MetadataCheckInCommentOptions.SystemValue_Picture
                            DocumentMetadata.MetadataSettings.CheckInComments = sValue
                        Case TaskWizard.ResourceStrings.UseValueInCsvFileOption()
                            DocumentMetadata.MetadataSettings.CheckInCommentOption = MetadataCheckInCommentOptions.UseValueInCSVFile
                            DocumentMetadata.MetadataSettings.CheckInComments = sValue
                        Case TaskWizard.ResourceStrings.SharePointValueOption()
                            DocumentMetadata.MetadataSettings.CheckInCommentOption = MetadataCheckInCommentOptions.SharePointValue
                            DocumentMetadata.MetadataSettings.CheckInComments = sValue
                        Case TaskWizard.ResourceStrings.CamlFieldValueOption()
                            DocumentMetadata.MetadataSettings.CheckInCommentOption = MetadataCheckInCommentOptions.SharePointValueInCamlField
                            DocumentMetadata.MetadataSettings.CheckInComments = sValue
                        ' Unmatched option text clears the check-in comment and sets the option to
                        ' None.
                        Case Else
                            DocumentMetadata.MetadataSettings.CheckInCommentOption = MetadataCheckInCommentOptions.None
                            DocumentMetadata.MetadataSettings.CheckInComments = ""
                    End Select
                    ' The alternate element is stored for every found row, whether or not an
                    ' option matched.
                    DocumentMetadata.MetadataSettings.AlternateCheckInComments = sElementName
                End If
            Catch ex As Exception
                ' Read or mapping failures for the check-in row are logged here, and the settings
                ' already written stay as they are.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(TaskWizard.ResourceStrings.LogSection(), TaskWizard.ResourceStrings.CheckInCommentsMappingError(), ex.Message)
            End Try
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(TaskWizard.ResourceStrings.LogSection(), TaskWizard.ResourceStrings.CheckInCommentsError(), ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Maps the row keyed by FolderNameKey onto FolderNameOption, FolderName and
    ''' AlternateFolderName. As with the content type, the outer catch writes no log entry.
    ''' </summary>
    Private Sub ApplyFolderName()
        Try

            Dim nIndexOfColumn As Integer
            Dim sElementName As String
            nIndexOfColumn = Me.ItemsToMapListView.Items.IndexOfKey(TaskWizard.ResourceStrings.FolderNameKey())
            Try
                If nIndexOfColumn <> -1 Then
                    Dim colItem As ListViewItem = Me.ItemsToMapListView.Items(nIndexOfColumn)
                    Dim sColumnName As String = colItem.SubItems(1).Text
                    Dim sValue As String = colItem.SubItems(2).Text
                    sElementName = colItem.SubItems(3).Text

                    ' DocumentValueOption() selects FileName and PictureValueOption() selects
                    ' FileName_Picture. The other three options map to the CSV, SharePoint and
                    ' CAML-field sources, each keeping the subitem-2 text as FolderName.
                    Select Case sColumnName
                        Case TaskWizard.ResourceStrings.DocumentValueOption()
                            DocumentMetadata.MetadataSettings.FolderNameOption = MetadataNameOptions.FileName
                            DocumentMetadata.MetadataSettings.FolderName = sValue
                        Case TaskWizard.ResourceStrings.PictureValueOption()
                            DocumentMetadata.MetadataSettings.FolderNameOption = MetadataNameOptions.FileName_Picture
                            DocumentMetadata.MetadataSettings.FolderName = sValue
                        Case TaskWizard.ResourceStrings.UseValueInCsvFileOption()
                            DocumentMetadata.MetadataSettings.FolderNameOption = MetadataNameOptions.UseValueInCSVFile
                            DocumentMetadata.MetadataSettings.FolderName = sValue
                        Case TaskWizard.ResourceStrings.SharePointValueOption()
                            DocumentMetadata.MetadataSettings.FolderNameOption = MetadataNameOptions.SharePointValue
                            DocumentMetadata.MetadataSettings.FolderName = sValue
                        Case TaskWizard.ResourceStrings.CamlFieldValueOption()
                            DocumentMetadata.MetadataSettings.FolderNameOption = MetadataNameOptions.ValueOfCamlField
                            DocumentMetadata.MetadataSettings.FolderName = sValue
                        ' Unknown option text resets the folder option to None and blanks the
                        ' folder name.
                        Case Else
                            DocumentMetadata.MetadataSettings.FolderNameOption = MetadataNameOptions.None
                            DocumentMetadata.MetadataSettings.FolderName = ""
                    End Select
                    ' Written after the Select for every found row, so the alternate element name
                    ' is kept even when the option is None.
                    DocumentMetadata.MetadataSettings.AlternateFolderName = sElementName
                End If
            Catch ex As Exception
                ' Read or mapping failures for the folder-name row are logged here and not passed
                ' to the caller.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(TaskWizard.ResourceStrings.LogSection(), TaskWizard.ResourceStrings.FolderNameMappingError(), ex.Message)
            End Try
        Catch ex As Exception
        End Try

    End Sub

#End Region

#End Region

End Class
End Namespace
