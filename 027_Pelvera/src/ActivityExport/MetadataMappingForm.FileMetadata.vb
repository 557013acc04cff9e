' Copies the user's choices from fixed rows of ItemsToMapListView into the shared
' MetadataSettingsHolder.MetadataSettings object, and two helpers fill a row from a comment option
' in the same layout. Each row holds the option label in sub-item 1, the primary value in sub-item
' 2 and an alternate value in sub-item 3. Each Apply method compares the label with UiText
' strings, sets the matching enum value and stores the value text. The hard-coded row indexes (0,
' 1 and 8 to 16) depend on the order in which the list rows were built. Each method catches and
' logs its own exceptions, so a failure leaves only that method's settings partly written, and
' later calls still run.
#Region " Imports "
Imports TaskWizard
Imports Pelvera.DocKIT.Controls
Imports Pelvera.Windows.Application.Logging

#End Region

Namespace ActivityExport
Partial Public Class MetadataMappingForm
    Inherits System.Windows.Forms.Form

#Region " Private Methods "

    ''' <summary>
    ''' Appends three sub-items after the item's text, giving the label, value and tag layout that
    ''' ApplyContentApprovalStatusMetadata reads back. AddPrefix is shown with the column label,
    ''' which that method maps back to AddPrefix. Every other option except EverytimeAddingCommnet
    ''' is shown with the value label, which maps back to SpecifyComment. Because Add appends, a
    ''' second call on the same item adds sub-items 4 to 6, and the Apply methods still read only
    ''' sub-items 1 to 3.
    ''' </summary>
    Private Sub AddApproverCommentSubItems(ByVal item As ListViewItem, ByVal itemType As ApproverCommentOptions, ByVal value As String, ByVal tagValue As String)
        Try

            Select Case itemType

                ' value and tagValue are dropped here, so the row carries only fixed texts and no
                ' comment value.
                Case ApproverCommentOptions.EverytimeAddingCommnet

                    item.SubItems.Add(UiText.NoneText())
                    item.SubItems.Add(UiText.EveryTimeText())
                    item.SubItems.Add(UiText.NoneText())
                Case ApproverCommentOptions.AddPrefix

                    item.SubItems.Add(UiText.ColumnOptionText())
                    item.SubItems.Add(value)
                    item.SubItems.Add(tagValue)

                ' SpecifyComment and any option without its own case end up here, labelled with
                ' the value text.
                Case Else

                    item.SubItems.Add(UiText.ValueOptionText())
                    item.SubItems.Add(value)
                    item.SubItems.Add(tagValue)

            End Select

        Catch ex As Exception
            ' An exception is logged and not rethrown, so the item keeps whatever sub-items were
            ' added before the failure.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.ErrorCodeText(), UiText.AddCommentItemErrorText(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same three-sub-item layout, paired with ApplyCheckInCommentMetadata. AddSuffix maps
    ''' to the column label and back to AddSuffix, and UseSourceComment maps to the source label and
    ''' back to UseSourceComment. AddPrefix and other options get the value label, which maps back
    ''' to AddPrefix. EverytimeAddingCommnet gets the none label. If that label matches none of the
    ''' three recognised labels, it falls to the Else branch there and becomes
    ''' EverytimeAddingCommnet again.
    ''' </summary>
    Private Sub AddCheckInCommentSubItems(ByVal item As ListViewItem, ByVal itemType As CheckInCommentOptions, ByVal value As String, ByVal tagValue As String)
        Try
            Select Case itemType

                Case CheckInCommentOptions.EverytimeAddingCommnet

                    item.SubItems.Add(UiText.NoneText())
                    item.SubItems.Add(UiText.EveryTimeText())
                    item.SubItems.Add(UiText.NoneText())
                Case CheckInCommentOptions.AddSuffix

                    item.SubItems.Add(UiText.ColumnOptionText())
                    item.SubItems.Add(value)
                    item.SubItems.Add(tagValue)
                Case CheckInCommentOptions.UseSourceComment

                    item.SubItems.Add(UiText.SourceOptionText())
                    item.SubItems.Add(value)
                    item.SubItems.Add(tagValue)
                ' AddPrefix has no case of its own and lands here. The value label it receives is
                ' what ApplyCheckInCommentMetadata turns back into AddPrefix.
                Case Else

                    item.SubItems.Add(UiText.ValueOptionText())
                    item.SubItems.Add(value)
                    item.SubItems.Add(tagValue)

            End Select

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.ErrorCodeText(), UiText.AddCommentItemErrorText(), ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Reads row 8 and maps the value label to Prefix, the column label to Suffix and the source
    ''' label to RemovePrefix. Every recognised label also stores sub-item 2 as FileName.
    ''' </summary>
    Private Sub ApplyFileNameMetadata()
        Try
            Dim fileNameItem As ListViewItem
            Dim lastNameImportOption As String
            Dim lastName As String
            Dim alterNateLastName As String
            ' A list with fewer than nine rows throws here. The exception is caught below, and no
            ' file-name setting is changed.
            fileNameItem = ItemsToMapListView.Items(8)
            lastNameImportOption = fileNameItem.SubItems(1).Text
            lastName = fileNameItem.SubItems(2).Text
            alterNateLastName = fileNameItem.SubItems(3).Text

            Select Case lastNameImportOption
                Case UiText.ValueOptionText()
                    MetadataSettingsHolder.MetadataSettings.FileNameOption = NameOptions.Prefix
                    MetadataSettingsHolder.MetadataSettings.FileName = lastName

                Case UiText.ColumnOptionText()
                    MetadataSettingsHolder.MetadataSettings.FileNameOption = NameOptions.Suffix
                    MetadataSettingsHolder.MetadataSettings.FileName = lastName
                Case UiText.SourceOptionText()
                    MetadataSettingsHolder.MetadataSettings.FileNameOption = NameOptions.RemovePrefix
                    MetadataSettingsHolder.MetadataSettings.FileName = lastName
                ' Only the option is reset here. FileName keeps whatever value it held before this
                ' call.
                Case Else
                    MetadataSettingsHolder.MetadataSettings.FileNameOption = NameOptions.None

            End Select


            ' The alternate value is stored for every label, including the unrecognised ones that
            ' set the option to None.
            MetadataSettingsHolder.MetadataSettings.AlternateFileName = alterNateLastName

        Catch ex As Exception

            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.SetValueErrorText(), _
                UiText.FileNameErrorText(), ex.Message)

        End Try
    End Sub
    ''' <summary>
    ''' Reads row 9. The import flag is set to True first and cleared only in the Else branch, so it
    ''' ends up True exactly when the label matches one of the four recognised options. The current,
    ''' column, alternate-column and value labels map to First_Date, Second_Date, Third_Date and
    ''' So_On.
    ''' </summary>
    Private Sub ApplyFileCreatedDateMetadata()
        Try
            Dim fileNameItem As ListViewItem
            Dim lastNameImportOption As String
            Dim lastName As String
            Dim alterNateLastName As String
            fileNameItem = ItemsToMapListView.Items(9)
            lastNameImportOption = fileNameItem.SubItems(1).Text
            lastName = fileNameItem.SubItems(2).Text
            alterNateLastName = fileNameItem.SubItems(3).Text
            MetadataSettingsHolder.MetadataSettings.ImportFileCreatedDate = True
            Select Case lastNameImportOption
                Case UiText.CurrentOptionText()

                    ' Both marker texts are removed and the result is trimmed after each pass. A
                    ' value made of a marker, a space and a date string is reduced to just that
                    ' date string before it is stored.
                    lastName = lastName.Replace(UiText.CurrentMarkerText(), "").Trim()
                    lastName = lastName.Replace(UiText.CurrentMarkerAltText(), "").Trim()
                    MetadataSettingsHolder.MetadataSettings.FileCreatedDateOptions = SystemDateUpdateOptions.First_Date
                    MetadataSettingsHolder.MetadataSettings.FileCreatedDate = lastName
                Case UiText.ColumnOptionText()
                    MetadataSettingsHolder.MetadataSettings.FileCreatedDateOptions = SystemDateUpdateOptions.Second_Date
                    MetadataSettingsHolder.MetadataSettings.FileCreatedDate = lastName

                Case UiText.AlternateColumnOptionText()
                    MetadataSettingsHolder.MetadataSettings.FileCreatedDateOptions = SystemDateUpdateOptions.Third_Date
                    MetadataSettingsHolder.MetadataSettings.FileCreatedDate = lastName
                Case UiText.ValueOptionText()
                    MetadataSettingsHolder.MetadataSettings.FileCreatedDateOptions = SystemDateUpdateOptions.So_On
                    MetadataSettingsHolder.MetadataSettings.FileCreatedDate = lastName
                ' FileCreatedDate is left unchanged here, so an earlier value stays in the
                ' settings while import is turned off.
                Case Else
                    MetadataSettingsHolder.MetadataSettings.ImportFileCreatedDate = False
                    MetadataSettingsHolder.MetadataSettings.FileCreatedDateOptions = SystemDateUpdateOptions.None

            End Select


            ' The alternate date text is stored unconditionally, even when import was just turned
            ' off.
            MetadataSettingsHolder.MetadataSettings.AlternateFileCreatedDate = alterNateLastName

        Catch ex As Exception

            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.SetValueErrorText(), _
                UiText.FileCreatedDateErrorText(), ex.Message)

        End Try
    End Sub
    ''' <summary>
    ''' Follows the same steps as ApplyFileCreatedDateMetadata, but on row 10. It adds a no-change
    ''' label that maps to No_Change. That label keeps ImportFileModifiedDate True and still stores
    ''' the value text.
    ''' </summary>
    Private Sub ApplyFileModifiedDateMetadata()
        Try
            Dim fileNameItem As ListViewItem
            Dim lastNameImportOption As String
            Dim lastName As String
            Dim alterNateLastName As String
            fileNameItem = ItemsToMapListView.Items(10)
            lastNameImportOption = fileNameItem.SubItems(1).Text
            lastName = fileNameItem.SubItems(2).Text
            alterNateLastName = fileNameItem.SubItems(3).Text
            MetadataSettingsHolder.MetadataSettings.ImportFileModifiedDate = True
            Select Case lastNameImportOption
                Case UiText.CurrentOptionText()

                    ' The same marker stripping as for the created date: both markers are removed
                    ' and the text is trimmed twice.
                    lastName = lastName.Replace(UiText.CurrentMarkerText(), "").Trim()
                    lastName = lastName.Replace(UiText.CurrentMarkerAltText(), "").Trim()
                    MetadataSettingsHolder.MetadataSettings.FileModifiedDateOptions = SystemDateUpdateOptions.First_Date
                    MetadataSettingsHolder.MetadataSettings.FileModifiedDate = lastName
                Case UiText.ColumnOptionText()
                    MetadataSettingsHolder.MetadataSettings.FileModifiedDateOptions = SystemDateUpdateOptions.Second_Date
                    MetadataSettingsHolder.MetadataSettings.FileModifiedDate = lastName

                Case UiText.AlternateColumnOptionText()
                    MetadataSettingsHolder.MetadataSettings.FileModifiedDateOptions = SystemDateUpdateOptions.Third_Date
                    MetadataSettingsHolder.MetadataSettings.FileModifiedDate = lastName
                Case UiText.ValueOptionText()
                    MetadataSettingsHolder.MetadataSettings.FileModifiedDateOptions = SystemDateUpdateOptions.So_On
                    MetadataSettingsHolder.MetadataSettings.FileModifiedDate = lastName
                ' No_Change still counts as an import, because the flag set to True above is not
                ' cleared here.
                Case UiText.NoChangeOptionText()
                    MetadataSettingsHolder.MetadataSettings.FileModifiedDateOptions = SystemDateUpdateOptions.No_Change
                    MetadataSettingsHolder.MetadataSettings.FileModifiedDate = lastName
                ' Both the option and the import flag are reset. FileModifiedDate keeps its
                ' previous value.
                Case Else
                    MetadataSettingsHolder.MetadataSettings.FileModifiedDateOptions = SystemDateUpdateOptions.None
                    MetadataSettingsHolder.MetadataSettings.ImportFileModifiedDate = False

            End Select


            MetadataSettingsHolder.MetadataSettings.AlternateFileModifiedDate = alterNateLastName

        Catch ex As Exception

            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.SetValueErrorText(), _
                UiText.FileModifiedDateErrorText(), ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Reads row 11. The value, current, column, alternate-column and source labels map to
    ''' Use_Active_Directory_Value, the long current-date option, First_User, Second_User and So_On.
    ''' After the Select, the alternate value's type is taken from the tag on sub-item 3.
    ''' </summary>
    Private Sub ApplyFileCreatedByMetadata()
        Try
            Dim nLastNameFieldType As Integer
            Dim fileNameItem As ListViewItem
            Dim lastNameImportOption As String
            Dim lastName As String
            Dim alterNateLastName As String
            fileNameItem = ItemsToMapListView.Items(11)
            lastNameImportOption = fileNameItem.SubItems(1).Text
            lastName = fileNameItem.SubItems(2).Text
            alterNateLastName = fileNameItem.SubItems(3).Text
            ' CInt turns a Nothing tag into 0 but throws on a non-numeric tag. That exception
            ' happens before any setting is written, so the method logs it and changes nothing.
            nLastNameFieldType = CInt(fileNameItem.SubItems(3).Tag)
            MetadataSettingsHolder.MetadataSettings.ImportFileCreatedBy = True

            Select Case lastNameImportOption

                Case UiText.ValueOptionText()
                    MetadataSettingsHolder.MetadataSettings.FileCreatedByOptions = SystemUserUpdateOptions.Use_Active_Directory_Value
                    MetadataSettingsHolder.MetadataSettings.FileCreatedBy = lastName

                Case UiText.CurrentOptionText()
                    ' Both marker texts are stripped, as in the date methods, before the user
                    ' value is stored.
                    lastName = lastName.Replace(UiText.CurrentMarkerText(), "").Trim()
                    lastName = lastName.Replace(UiText.CurrentMarkerAltText(), "").Trim()
                    MetadataSettingsHolder.MetadataSettings.FileCreatedByOptions = SystemUserUpdateOptions.So_Where_as_Today_is_a_Date_Rather_Than_A_Static_Value_
                    MetadataSettingsHolder.MetadataSettings.FileCreatedBy = lastName
                Case UiText.ColumnOptionText()
                    MetadataSettingsHolder.MetadataSettings.FileCreatedByOptions = SystemUserUpdateOptions.First_User
                    MetadataSettingsHolder.MetadataSettings.FileCreatedBy = lastName

                Case UiText.AlternateColumnOptionText()
                    MetadataSettingsHolder.MetadataSettings.FileCreatedByOptions = SystemUserUpdateOptions.Second_User
                    MetadataSettingsHolder.MetadataSettings.FileCreatedBy = lastName
                Case UiText.SourceOptionText()
                    MetadataSettingsHolder.MetadataSettings.FileCreatedByOptions = SystemUserUpdateOptions.So_On
                    MetadataSettingsHolder.MetadataSettings.FileCreatedBy = lastName
                Case Else
                    MetadataSettingsHolder.MetadataSettings.ImportFileCreatedBy = False
                    MetadataSettingsHolder.MetadataSettings.FileCreatedByOptions = SystemUserUpdateOptions.None

            End Select
            ' The tag is read as a string and parsed as an integer, so a tag of "2" becomes
            ' AlternatevlaueType value 2. A Nothing tag passes the CInt above as 0 but makes
            ' Integer.Parse throw here. In that case the option fields are already written, while
            ' both alternate fields are left unchanged.
            MetadataSettingsHolder.MetadataSettings.AlternateFileCreatedByType = CType(Integer.Parse(CType(fileNameItem.SubItems(3).Tag, String)), AlternatevlaueType)
            MetadataSettingsHolder.MetadataSettings.AlternateFileCreatedBy = alterNateLastName

        Catch ex As Exception

            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.SetValueErrorText(), _
                UiText.FileCreatedByErrorText(), ex.Message)

        End Try
    End Sub


    ''' <summary>
    ''' Works like ApplyFileCreatedByMetadata on row 12, with one more no-change label that maps to
    ''' No_Change and keeps ImportFileModifiedBy True.
    ''' </summary>
    Private Sub ApplyFileModifiedByMetadata()
        Try
            Dim fileNameItem As ListViewItem
            Dim lastNameImportOption As String
            Dim lastName As String
            Dim alterNateLastName As String
            fileNameItem = ItemsToMapListView.Items(12)
            lastNameImportOption = fileNameItem.SubItems(1).Text
            lastName = fileNameItem.SubItems(2).Text
            alterNateLastName = fileNameItem.SubItems(3).Text
            MetadataSettingsHolder.MetadataSettings.ImportFileModifiedBy = True
            Select Case lastNameImportOption
                Case UiText.ValueOptionText()
                    MetadataSettingsHolder.MetadataSettings.FileModifiedByOptions = SystemUserUpdateOptions.Use_Active_Directory_Value
                    MetadataSettingsHolder.MetadataSettings.FileModifiedBy = lastName


                Case UiText.CurrentOptionText()
                    ' Both marker texts are removed before storing, the same as for the created-by
                    ' row.
                    lastName = lastName.Replace(UiText.CurrentMarkerText(), "").Trim()
                    lastName = lastName.Replace(UiText.CurrentMarkerAltText(), "").Trim()
                    MetadataSettingsHolder.MetadataSettings.FileModifiedByOptions = SystemUserUpdateOptions.So_Where_as_Today_is_a_Date_Rather_Than_A_Static_Value_
                    MetadataSettingsHolder.MetadataSettings.FileModifiedBy = lastName
                Case UiText.ColumnOptionText()
                    MetadataSettingsHolder.MetadataSettings.FileModifiedByOptions = SystemUserUpdateOptions.First_User
                    MetadataSettingsHolder.MetadataSettings.FileModifiedBy = lastName

                Case UiText.AlternateColumnOptionText()
                    MetadataSettingsHolder.MetadataSettings.FileModifiedByOptions = SystemUserUpdateOptions.Second_User
                    MetadataSettingsHolder.MetadataSettings.FileModifiedBy = lastName
                Case UiText.SourceOptionText()
                    MetadataSettingsHolder.MetadataSettings.FileModifiedByOptions = SystemUserUpdateOptions.So_On
                    MetadataSettingsHolder.MetadataSettings.FileModifiedBy = lastName
                Case UiText.NoChangeOptionText()
                    MetadataSettingsHolder.MetadataSettings.FileModifiedByOptions = SystemUserUpdateOptions.No_Change
                    MetadataSettingsHolder.MetadataSettings.FileModifiedBy = lastName
                ' The import flag is cleared and the option reset. FileModifiedBy keeps its
                ' earlier value.
                Case Else
                    MetadataSettingsHolder.MetadataSettings.ImportFileModifiedBy = False
                    MetadataSettingsHolder.MetadataSettings.FileModifiedByOptions = SystemUserUpdateOptions.None

            End Select
            ' The same tag parsing as for the created-by row: a Nothing or non-numeric tag throws
            ' after the option is set and before the alternate value is stored.
            MetadataSettingsHolder.MetadataSettings.AlternateFileModifiedByType = CType(Integer.Parse(CType(fileNameItem.SubItems(3).Tag, String)), AlternatevlaueType)
            MetadataSettingsHolder.MetadataSettings.AlternateFileModifiedBy = alterNateLastName


        Catch ex As Exception

            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.SetValueErrorText(), _
                UiText.FileModifiedByErrorText(), ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Reads row 13 and maps the value, column, alternate-column and source labels to Prefix,
    ''' Suffix, RemoveSuffix and RemovePrefix. It has no import flag of its own, so an unrecognised
    ''' label only sets the option to None and leaves FileContentType unchanged.
    ''' </summary>
    Private Sub ApplyFileContentTypeMetadata()
        Try
            Dim fileNameItem As ListViewItem
            Dim lastNameImportOption As String
            Dim lastName As String
            Dim alterNateLastName As String
            fileNameItem = ItemsToMapListView.Items(13)
            lastNameImportOption = fileNameItem.SubItems(1).Text
            lastName = fileNameItem.SubItems(2).Text
            alterNateLastName = fileNameItem.SubItems(3).Text
            Select Case lastNameImportOption
                Case UiText.ValueOptionText()
                    MetadataSettingsHolder.MetadataSettings.FileContentTypeOption = ContentTypeOptions.Prefix
                    MetadataSettingsHolder.MetadataSettings.FileContentType = lastName

                Case UiText.ColumnOptionText()
                    MetadataSettingsHolder.MetadataSettings.FileContentTypeOption = ContentTypeOptions.Suffix
                    MetadataSettingsHolder.MetadataSettings.FileContentType = lastName
                Case UiText.AlternateColumnOptionText()
                    MetadataSettingsHolder.MetadataSettings.FileContentTypeOption = ContentTypeOptions.RemoveSuffix
                    MetadataSettingsHolder.MetadataSettings.FileContentType = lastName
                Case UiText.SourceOptionText()
                    MetadataSettingsHolder.MetadataSettings.FileContentTypeOption = ContentTypeOptions.RemovePrefix
                    MetadataSettingsHolder.MetadataSettings.FileContentType = lastName

                Case Else
                    MetadataSettingsHolder.MetadataSettings.FileContentTypeOption = ContentTypeOptions.None

            End Select

            ' The alternate content type is stored for every label.
            MetadataSettingsHolder.MetadataSettings.AlternateFileContentType = alterNateLastName

        Catch ex As Exception

            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.SetValueErrorText(), _
                UiText.ContentTypeErrorText(), ex.Message)

        End Try
    End Sub
    ''' <summary>
    ''' Reads two rows. Row 14 gives the approval status and its alternate. Row 15 gives the
    ''' approver comment option, the comment text and its alternate. The two are handled in that
    ''' order inside one Try, so an error in the status part skips everything for the comment row.
    ''' </summary>
    Private Sub ApplyContentApprovalStatusMetadata()
        Try
            Dim nLastNameFieldType As Integer
            Dim fileNameItem As ListViewItem
            Dim lastNameImportOption As String
            Dim lastName As String
            Dim alterNateLastName As String
            Dim approverCommentItem As ListViewItem
            Dim ApprovalStatusImportOption As String
            Dim ApprovalStatusColumn As String
            Dim ApprovalStatusComment As String

            fileNameItem = ItemsToMapListView.Items(14)
            lastNameImportOption = fileNameItem.SubItems(1).Text
            lastName = fileNameItem.SubItems(2).Text
            alterNateLastName = fileNameItem.SubItems(3).Text
            ' This starting value is used only if the value branch does not replace it. The other
            ' branches set the status directly.
            nLastNameFieldType = ContentApprovalStatusOptions.NoStatus
            approverCommentItem = ItemsToMapListView.Items(15)
            ApprovalStatusImportOption = approverCommentItem.SubItems(1).Text
            ApprovalStatusColumn = approverCommentItem.SubItems(2).Text
            ApprovalStatusComment = approverCommentItem.SubItems(3).Text
            Select Case lastNameImportOption
                Case UiText.ValueOptionText()
                    ' Only the display text is translated to the enum key, and the comparison
                    ' ignores case. Any other text goes to Enum.Parse unchanged.
                    If String.Equals(lastName, UiText.ApprovalStatusDisplayText(), StringComparison.InvariantCultureIgnoreCase) Then
                        lastName = UiText.ApprovalStatusKeyText()
                    End If
                    ' Enum.Parse matches member names with case sensitivity and also accepts
                    ' numeric strings. A name that is not in ContentApprovalStatusOptions throws,
                    ' which is logged and leaves the status, the alternate and all comment
                    ' settings unchanged.
                    nLastNameFieldType = CInt([Enum].Parse(GetType(ContentApprovalStatusOptions), CType(lastName, String)))
                    MetadataSettingsHolder.MetadataSettings.FileContentApprovalStatus = CType(nLastNameFieldType, ContentApprovalStatusOptions)

                ' For the column options, sub-item 2 is stored as a column name, not as a status.
                Case UiText.ColumnOptionText()
                    MetadataSettingsHolder.MetadataSettings.FileContentApprovalStatus = CType(ContentApprovalStatusOptions.From_Prefix, ContentApprovalStatusOptions)
                    MetadataSettingsHolder.MetadataSettings.FileContentApprovalStatusColumnName = lastName

                Case UiText.AlternateColumnOptionText()
                    MetadataSettingsHolder.MetadataSettings.FileContentApprovalStatus = CType(ContentApprovalStatusOptions.From_Suffix, ContentApprovalStatusOptions)
                    MetadataSettingsHolder.MetadataSettings.FileContentApprovalStatusColumnName = lastName

                ' FileContentApprovalStatusColumnName keeps its previous value when the status
                ' resets to NoStatus.
                Case Else
                    MetadataSettingsHolder.MetadataSettings.FileContentApprovalStatus = CType(ContentApprovalStatusOptions.NoStatus, ContentApprovalStatusOptions)

            End Select

            MetadataSettingsHolder.MetadataSettings.AlternateFileContentApprovalStatus = alterNateLastName
            ' These labels are the same ones AddApproverCommentSubItems writes. The value label
            ' gives SpecifyComment and the column label gives AddPrefix.
            Select Case ApprovalStatusImportOption
                Case UiText.ValueOptionText()
                    MetadataSettingsHolder.MetadataSettings.FileApproverCommentsOption = ApproverCommentOptions.SpecifyComment
                    MetadataSettingsHolder.MetadataSettings.FileContentApprovalStatusComment = ApprovalStatusColumn
                Case UiText.ColumnOptionText()
                    MetadataSettingsHolder.MetadataSettings.FileApproverCommentsOption = ApproverCommentOptions.AddPrefix
                    MetadataSettingsHolder.MetadataSettings.FileContentApprovalStatusComment = ApprovalStatusColumn
                ' Only the comment text is cleared. FileApproverCommentsOption keeps whatever
                ' option it held before.
                Case Else
                    MetadataSettingsHolder.MetadataSettings.FileContentApprovalStatusComment = ""
            End Select

            ' The alternate comment comes from sub-item 3 of row 15, not row 14.
            MetadataSettingsHolder.MetadataSettings.AlternateFileContentApprovalStatusComment = ApprovalStatusComment
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.SetValueErrorText(), UiText.ApprovalStatusErrorText(), ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Reads row 16, the counterpart of AddCheckInCommentSubItems. The value label gives AddPrefix,
    ''' the column label AddSuffix and the source label UseSourceComment.
    ''' </summary>
    Private Sub ApplyCheckInCommentMetadata()
        Try

            Dim fileNameItem As ListViewItem
            Dim lastNameImportOption As String
            Dim lastName As String
            Dim alterNateLastName As String
            fileNameItem = ItemsToMapListView.Items(16)
            lastNameImportOption = fileNameItem.SubItems(1).Text
            lastName = fileNameItem.SubItems(2).Text
            alterNateLastName = fileNameItem.SubItems(3).Text

            Select Case lastNameImportOption
                Case UiText.ValueOptionText()
                    MetadataSettingsHolder.MetadataSettings.CheckInCommentOption = CheckInCommentOptions.AddPrefix
                    MetadataSettingsHolder.MetadataSettings.CheckInComments = lastName

                Case UiText.ColumnOptionText()
                    MetadataSettingsHolder.MetadataSettings.CheckInCommentOption = CheckInCommentOptions.AddSuffix
                    MetadataSettingsHolder.MetadataSettings.CheckInComments = lastName
                Case UiText.SourceOptionText()
                    MetadataSettingsHolder.MetadataSettings.CheckInCommentOption = CheckInCommentOptions.UseSourceComment
                    MetadataSettingsHolder.MetadataSettings.CheckInComments = lastName
                ' Unlike most Else branches here, this one sets a concrete option and clears the
                ' comment text instead of keeping the old value. Any unrecognised label, including
                ' the none label, therefore becomes EverytimeAddingCommnet with an empty comment.
                Case Else
                    MetadataSettingsHolder.MetadataSettings.CheckInCommentOption = CheckInCommentOptions.EverytimeAddingCommnet
                    MetadataSettingsHolder.MetadataSettings.CheckInComments = ""
            End Select

            MetadataSettingsHolder.MetadataSettings.AlternateCheckInComments = alterNateLastName

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.SetValueErrorText(), _
            UiText.CheckInCommentErrorText(), ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Applies the file-name mapping to row 0: the value label gives Prefix, the column label
    ''' Suffix and the source label RemovePrefix. An unrecognised label sets None and keeps the
    ''' existing FolderName.
    ''' </summary>
    Private Sub ApplyFolderNameMetadata()
        Try
            Dim fileNameItem As ListViewItem
            Dim lastNameImportOption As String
            Dim lastName As String
            Dim alterNateLastName As String
            fileNameItem = ItemsToMapListView.Items(0)
            lastNameImportOption = fileNameItem.SubItems(1).Text
            lastName = fileNameItem.SubItems(2).Text
            alterNateLastName = fileNameItem.SubItems(3).Text

            Select Case lastNameImportOption
                Case UiText.ValueOptionText()
                    MetadataSettingsHolder.MetadataSettings.FolderNameOption = NameOptions.Prefix
                    MetadataSettingsHolder.MetadataSettings.FolderName = lastName

                Case UiText.ColumnOptionText()
                    MetadataSettingsHolder.MetadataSettings.FolderNameOption = NameOptions.Suffix
                    MetadataSettingsHolder.MetadataSettings.FolderName = lastName

                Case UiText.SourceOptionText()
                    MetadataSettingsHolder.MetadataSettings.FolderNameOption = NameOptions.RemovePrefix
                    MetadataSettingsHolder.MetadataSettings.FolderName = lastName

                Case Else
                    MetadataSettingsHolder.MetadataSettings.FolderNameOption = NameOptions.None

            End Select


            ' The alternate folder name is written for every label.
            MetadataSettingsHolder.MetadataSettings.AlternateFolderName = alterNateLastName

        Catch ex As Exception

            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.SetValueErrorText(), _
                UiText.FolderNameErrorText(), ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Reads row 1. It recognises only the current, column and value labels, which map to
    ''' First_Date, Second_Date and So_On. The alternate-column label that the file date rows accept
    ''' falls to Else here and turns ImportFolderCreatedDate off.
    ''' </summary>
    Private Sub ApplyFolderCreatedDateMetadata()
        Try
            Dim fileNameItem As ListViewItem
            Dim lastNameImportOption As String
            Dim lastName As String
            Dim alterNateLastName As String
            fileNameItem = ItemsToMapListView.Items(1)
            lastNameImportOption = fileNameItem.SubItems(1).Text
            lastName = fileNameItem.SubItems(2).Text
            alterNateLastName = fileNameItem.SubItems(3).Text
            MetadataSettingsHolder.MetadataSettings.ImportFolderCreatedDate = True
            Select Case lastNameImportOption
                Case UiText.CurrentOptionText()

                    ' The current-date value has both markers stripped and is trimmed, as in the
                    ' file date methods.
                    lastName = lastName.Replace(UiText.CurrentMarkerText(), "").Trim()
                    lastName = lastName.Replace(UiText.CurrentMarkerAltText(), "").Trim()
                    MetadataSettingsHolder.MetadataSettings.FolderCreatedDateOptions = SystemDateUpdateOptions.First_Date
                    MetadataSettingsHolder.MetadataSettings.FolderCreatedDate = lastName
                Case UiText.ColumnOptionText()
                    MetadataSettingsHolder.MetadataSettings.FolderCreatedDateOptions = SystemDateUpdateOptions.Second_Date
                    MetadataSettingsHolder.MetadataSettings.FolderCreatedDate = lastName

                Case UiText.ValueOptionText()
                    MetadataSettingsHolder.MetadataSettings.FolderCreatedDateOptions = SystemDateUpdateOptions.So_On
                    MetadataSettingsHolder.MetadataSettings.FolderCreatedDate = lastName
                ' The import flag and option are reset, and FolderCreatedDate keeps its previous
                ' value.
                Case Else
                    MetadataSettingsHolder.MetadataSettings.ImportFolderCreatedDate = False
                    MetadataSettingsHolder.MetadataSettings.FolderCreatedDateOptions = SystemDateUpdateOptions.None

            End Select


            ' The alternate date is stored whatever the label, even when import was switched off
            ' above.
            MetadataSettingsHolder.MetadataSettings.AlternateFolderCreatedDate = alterNateLastName

        Catch ex As Exception

            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.SetValueErrorText(), _
                UiText.FolderCreatedDateErrorText(), ex.Message)

        End Try
    End Sub

#End Region

End Class
End Namespace
