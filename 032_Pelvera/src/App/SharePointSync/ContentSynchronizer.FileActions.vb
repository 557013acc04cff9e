' Uploads a file into a SharePoint document library through the client object model, writes its
' metadata, and performs check-out, check-in and content approval. Four smaller functions then
' check in, check out, undo a check-out of, or delete a single file by server-relative path. Every
' function opens its own ClientContext from the SharePointWeb it receives. Client-object-model
' calls are only queued until ExecuteQuery, so the order of those calls decides what reaches the
' server together. Failures are logged through ErrorLog.ActiveErrorLogWriter and rethrown as a
' plain Exception carrying the message, so a function that returns at all returns True.
Imports Pelvera.Windows.Application.Logging
Imports Microsoft.SharePoint.Client
Imports Pelvera.Windows.Application
Imports System.DirectoryServices.AccountManagement
Imports Microsoft.IdentityModel.Claims
Imports System.Text
Imports System.ServiceModel
Imports Microsoft.SharePoint.Client.DocumentManagement
Imports Microsoft.SharePoint.Client.UserProfiles
Imports Microsoft.SharePoint.Client.Publishing
Imports System.ServiceModel.Description
Imports System.Security.Cryptography.X509Certificates
Imports System.Globalization
Imports SiteManagement

Namespace App.SharePointSync
Partial Public Class ContentSynchronizer

#Region "Library"


    ''' <summary>
    ''' Upload physical file
    ''' </summary>
    Friend Function UploadFile(ByVal siteItemToRead As SharePointWeb,
                                    ByVal fileName As String,
                                    ByVal fileData As System.IO.Stream,
                                    ByVal fileFolder As String,
                                    ByVal currentListSettings As ListDefinition,
                                    ByVal itemProperties As System.Collections.Specialized.NameValueCollection,
                                    ByVal columnDateKind As Dictionary(Of String, DateTimeKind),
                                    ByVal multiselectlookfield As List(Of String),
                                    ByVal isCheckout As Boolean,
                                    ByRef ItemId As String, ByRef userFieldValue As String, Optional ByVal comment As String = "") As Boolean
        ' Declared outside the Try so the catch handlers can write the list's versioning and
        ' moderation settings back to it.
        Dim o365List As Microsoft.SharePoint.Client.List = Nothing
        Using clientContext As ClientContext = siteItemToRead.Sites2010.ReturnClientContext(siteItemToRead.SiteUrl)
            ' The folder is made server-relative by prefixing the LeftSlash resource string when
            ' it is missing, and the same separator joins folder and file name into the upload
            ' URL.
            If Not fileFolder.StartsWith(SharePointDefinition.ResourceStrings.LeftSlash()) Then fileFolder = String.Concat(SharePointDefinition.ResourceStrings.LeftSlash(), fileFolder)
            Dim completeFileName As String = String.Concat(fileFolder, SharePointDefinition.ResourceStrings.LeftSlash(), fileName)
            Dim isInvalidString As Boolean = False
            Dim ischeckoutNeeded As Boolean = False
            Dim isApproveRejectNeeded As Boolean = False
            ' Tracks three things: isInvalidString is unused below, ischeckoutNeeded decides the
            ' check-out/check-in pair, and isApproveRejectNeeded becomes True only when a
            ' non-empty approval status or approval text value is present.
            Try
                'Load a list
                clientContext.Load(clientContext.Web.Lists)

                ' Client Context to post file
                o365List = clientContext.Web.Lists.GetById(currentListSettings.ListId)
                ' Loading the list queues a request only; nothing reaches the server until the
                ' first ExecuteQuery.
                clientContext.Load(o365List)

                'Upload a file
                Dim fileInformation As New FileCreationInformation
                fileInformation.ContentStream = fileData
                fileInformation.Url = completeFileName
                ' Overwrite lets a file already at completeFileName be replaced instead of failing
                ' the add.
                fileInformation.Overwrite = True

                Dim uploadedFile As Microsoft.SharePoint.Client.File =
                    clientContext.Web.GetFolderByServerRelativeUrl(fileFolder).Files.Add(fileInformation)

                clientContext.Load(uploadedFile)

                ' The list item behind the uploaded file receives all metadata writes; they are
                ' sent with the next ExecuteQuery.
                Dim item = uploadedFile.ListItemAllFields
                If itemProperties IsNot Nothing Then
                    ' These keys are dropped from the caller's collection so the loop below never
                    ' writes them, and the caller sees them removed afterwards.
                    itemProperties.Remove(SharePointDefinition.ResourceStrings.ContentType())
                    itemProperties.Remove(SharePointDefinition.ResourceStrings.SPCreatedBy())
                    itemProperties.Remove(SharePointDefinition.ResourceStrings.SPModifiedBy())
                    itemProperties.Remove(SharePointDefinition.ResourceStrings.SPEffectiveStartDate())
                    itemProperties.Remove(SharePointDefinition.ResourceStrings.SPEffectiveEndDate())
                    itemProperties.Remove(SharePointDefinition.ResourceStrings.SPRecordLockedDate())
                    itemProperties.Remove(SharePointDefinition.ResourceStrings.SPDateCreated())
                    itemProperties.Remove(SharePointDefinition.ResourceStrings.SPDateModified())
                    itemProperties.Remove(SharePointDefinition.ResourceStrings.SPEncodedAbsPath())
                    itemProperties.Remove(SharePointDefinition.ResourceStrings.SPPath())
                    itemProperties.Remove(SharePointDefinition.ResourceStrings.SPExcludedField())

                    ' -1 means no approval status was resolved, either because the key is absent
                    ' or because the list has no moderation.
                    Dim fieldTrackingNumber As Integer = -1
                    If itemProperties.AllKeys.Contains(SharePointDefinition.ResourceStrings.SpApprovalStatus()) AndAlso currentListSettings.EnableModeration = True Then
                        fieldTrackingNumber = GetApprovalStatus(itemProperties(SharePointDefinition.ResourceStrings.SpApprovalStatus()), currentListSettings.ChoiceValues)
                    End If

                    ' With versioning and moderation on and a resolved status, isCheckout is
                    ' forced to True, which skips the explicit check-out unless that status is 0.
                    If currentListSettings.EnableVersioning AndAlso currentListSettings.EnableModeration AndAlso fieldTrackingNumber <> -1 Then
                        isCheckout = True
                    End If

                    ' A check-out is needed when the status is 0 or isCheckout is False. For
                    ' example, status 1 with isCheckout True needs none, while status -1 with
                    ' isCheckout False needs one. When itemProperties is Nothing the flag stays
                    ' False.
                    If fieldTrackingNumber <> 0 AndAlso isCheckout <> False Then
                        ischeckoutNeeded = False
                    Else
                        ischeckoutNeeded = True
                    End If

                    ' Lists with ForceCheckout are left alone here; they are handled by the minor
                    ' check-in after the loop.
                    If ischeckoutNeeded AndAlso currentListSettings.ForceCheckout = False Then
                        uploadedFile.CheckOut()
                    End If

                    ' Non-empty values are converted by column kind and written to the item. Empty
                    ' values clear the column instead.
                    For Each key As String In itemProperties.Keys
                        If Not String.IsNullOrEmpty(itemProperties(key)) Then
                            'taking decision of approve or reject
                            If (String.Equals(key, SharePointDefinition.ResourceStrings.SpApprovalStatus(), StringComparison.InvariantCultureIgnoreCase) Or
                            String.Equals(key, SharePointDefinition.ResourceStrings.SpApprovalStatusText(), StringComparison.InvariantCultureIgnoreCase)) Then

                                ' Approval columns are not written in this loop; they are applied
                                ' after check-in by the Select Case near the end.
                                isApproveRejectNeeded = True
                            ElseIf (String.Equals(key, SharePointDefinition.ResourceStrings.SPDoubleOption(), StringComparison.InvariantCultureIgnoreCase)) Then
                                ' Parses the value one character at a time. Each branch compares a
                                ' single character with a resource string, so a branch can match
                                ' only a one-character string. The SPDoubleOption0 character
                                ' starts collecting a name. A SPDoublePipe character discards the
                                ' collected text only when it equals SPDoublePipeText. The
                                ' SPSingleOption character ends the name and adds it once to
                                ' listChoices. Other characters are kept only while collecting.
                                Dim [value] As String = itemProperties(key)
                                Dim selectedChoices As String = String.Empty
                                Dim listChoices As New List(Of String)
                                Dim currentName As StringBuilder = New StringBuilder()
                                Dim isMultiSelectChoiceAdded As Boolean = False
                                For i As Integer = 0 To [value].Length - 1 Step 1
                                    Dim c As Char = [value].Chars(i)
                                    If (c.ToString() = SharePointDefinition.ResourceStrings.SPDoubleOption0()) Then
                                        isMultiSelectChoiceAdded = True
                                    ElseIf (c.ToString() = SharePointDefinition.ResourceStrings.SPDoublePipe()) Then
                                        If (String.Equals(currentName.ToString(), SharePointDefinition.ResourceStrings.SPDoublePipeText())) Then
                                            currentName.Clear()
                                            isMultiSelectChoiceAdded = False
                                        End If
                                    ElseIf (c.ToString() = SharePointDefinition.ResourceStrings.SPSingleOption()) Then
                                        isMultiSelectChoiceAdded = False
                                        If (Not listChoices.Contains(currentName.ToString())) Then
                                            listChoices.Add(currentName.ToString())
                                        End If
                                        currentName.Clear()
                                    ElseIf (isMultiSelectChoiceAdded) Then
                                        currentName.Append(c)
                                    End If
                                Next
                                ' Joins the distinct choices with the SPDoublePipe separator in
                                ' first-seen order. If the same name was terminated twice in the
                                ' value, it appears once.
                                For Each choice In listChoices
                                    If (String.IsNullOrEmpty(selectedChoices)) Then
                                        selectedChoices = choice
                                    Else
                                        selectedChoices += SharePointDefinition.ResourceStrings.SPDoublePipe() + choice
                                    End If
                                Next
                                Dim multiSelectPickerField As String = String.Concat(SharePointDefinition.ResourceStrings.SPMultiChoicePrefix(), selectedChoices)
                                ' The rebuilt multi-choice value goes into the SPMultiChoice
                                ' column. If the assignment throws, TryCorrectFieldValue is
                                ' consulted, and the write is retried once only when it returns
                                ' True.
                                Try
                                    item(SharePointDefinition.ResourceStrings.SPMultiChoice()) = multiSelectPickerField
                                Catch ex As Exception
                                    If TryCorrectFieldValue(multiSelectPickerField, SharePointDefinition.ResourceStrings.SPMultiChoice(), ex.Message, SharePointDefinition.ResourceStrings.MultiChoiceInvalidValue()) Then
                                        item(SharePointDefinition.ResourceStrings.SPMultiChoice()) = multiSelectPickerField
                                    End If
                                End Try
                                ' The raw double-option text is also written under its own key,
                                ' with the same one-retry recovery.
                                Try
                                    item(key) = itemProperties(key)
                                Catch ex As Exception
                                    Dim userValue As String = itemProperties(key)
                                    If TryCorrectFieldValue(userValue, key, ex.Message, SharePointDefinition.ResourceStrings.DoubleOptionInvalidValue()) Then
                                        item(key) = userValue
                                    End If
                                End Try
                            ElseIf columnDateKind.ContainsKey(key) Then
                                Dim [culture] As New CultureInfo(currentListSettings.LocaleId)
                                ' The initial value does not matter: TryParse overwrites it, and
                                ' the item is written only when one of the parses succeeds.
                                Dim [time] As DateTime = DateTime.Now
                                ' The text is parsed with the list's LocaleId first, then with the
                                ' current culture.
                                Dim isDateParsed As Boolean = DateTime.TryParse(itemProperties(key), [culture], DateTimeStyles.None, [time]) OrElse
                                    DateTime.TryParse(itemProperties(key), CultureInfo.CurrentCulture, DateTimeStyles.None, [time])
                                ' The ticks are kept and only the Kind is relabelled, so no
                                ' time-zone conversion happens. A parsed 10:00 in one of the three
                                ' start or expiry columns is sent as 10:00 UTC. In every other
                                ' date column it is sent as 10:00 Local.
                                If (String.Equals(SharePointDefinition.ResourceStrings.SPDtExpire(), key, StringComparison.InvariantCultureIgnoreCase) Or
                                String.Equals(SharePointDefinition.ResourceStrings.SPDtStart(), key, StringComparison.InvariantCultureIgnoreCase) Or
                                String.Equals(SharePointDefinition.ResourceStrings.SPPublishingExpirationDate(), key, StringComparison.InvariantCultureIgnoreCase)) Then
                                    [time] = New DateTime([time].Ticks, DateTimeKind.Utc)
                                Else
                                    [time] = New DateTime([time].Ticks, DateTimeKind.Local)
                                End If
                                If isDateParsed Then item(key) = [time]
                            ElseIf multiselectlookfield.Contains(key) Then
                                ' Builds a URL value from text split on '#'. "a" gives Url and
                                ' Description both "a". "a# b\"" gives Url "a" and Description
                                ' "b", after trimming spaces and a trailing quote. Any parts after
                                ' the second are ignored.
                                Dim currentfield As String = itemProperties(key)
                                Dim url As New FieldUrlValue
                                Dim arygroup As String() = currentfield.Split("#"c)
                                If arygroup.Length = 1 Then
                                    url.Url = arygroup(0)
                                    url.Description = arygroup(0)
                                Else
                                    url.Url = arygroup(0)
                                    url.Description = arygroup(1).Trim().TrimEnd(""""c)
                                End If
                                item(key) = url
                            Else
                                ' All other columns get the raw string, with the same
                                ' TryCorrectFieldValue recovery when the server-side conversion
                                ' throws.
                                Try
                                    item(key) = itemProperties(key)
                                Catch ex As Exception
                                    Dim userValue As String = itemProperties(key)
                                    If TryCorrectFieldValue(userValue, key, ex.Message, SharePointDefinition.ResourceStrings.FieldInvalidValue()) Then
                                        item(key) = userValue
                                    End If
                                End Try
                            End If
                        Else
                            ' An empty value clears only visible, writable columns other than the
                            ' approval pair. Date columns get an empty Nullable(Of Date) and the
                            ' rest an empty string. Indexing Fields with the key assumes the list
                            ' definition contains every key.
                            If Not currentListSettings.Fields(key).ColumnReadOnlyField AndAlso
                            Not currentListSettings.Fields(key).ColumnHidden AndAlso
                            Not String.Equals(key, SharePointDefinition.ResourceStrings.SpApprovalStatus(), StringComparison.InvariantCultureIgnoreCase) AndAlso
                            Not String.Equals(key, SharePointDefinition.ResourceStrings.SpApprovalStatusText(), StringComparison.InvariantCultureIgnoreCase) Then
                                If columnDateKind.ContainsKey(key) Then
                                    item(key) = New Nullable(Of Date)()
                                Else
                                    item(key) = String.Empty
                                End If
                            End If
                        End If
                    Next
                    ' Queues the metadata update. It is executed right away only when a positive
                    ' approval status was resolved; otherwise it goes with the check-in or final
                    ' query.
                    item.Update()

                    '---If approve reject status has been set to any value then
                    If fieldTrackingNumber > 0 Then
                        clientContext.ExecuteQuery()
                    End If

                End If

                If ischeckoutNeeded AndAlso currentListSettings.ForceCheckout = False Then
                    uploadedFile.CheckIn(comment, CheckinType.OverwriteCheckIn)
                    clientContext.ExecuteQuery()
                ElseIf (currentListSettings.ForceCheckout) Then
                    uploadedFile.CheckIn(comment, CheckinType.MinorCheckIn)
                    clientContext.ExecuteQuery()
                End If


                ' isApproveRejectNeeded can only be True when itemProperties was not Nothing, so
                ' reading the approval status from it here is guarded by that flag.
                If isApproveRejectNeeded AndAlso currentListSettings.EnableModeration Then
                    Dim approvalStatus As Integer = GetApprovalStatus(itemProperties(SharePointDefinition.ResourceStrings.SpApprovalStatus()), currentListSettings.ChoiceValues)
                    ' Status 0 publishes a major version first when minor versions are on, then
                    ' approves. Other statuses write the status and text columns, except status 2
                    ' on a versioned list without minor versions and status 3 on a list with minor
                    ' versions, which leave the item unchanged.
                    Select Case approvalStatus
                        Case 0
                            If currentListSettings.EnableMinorVersions Then
                                uploadedFile.Publish("")
                            End If
                            uploadedFile.Approve("")
                        Case Else
                            If approvalStatus = 2 AndAlso currentListSettings.EnableVersioning AndAlso currentListSettings.EnableMinorVersions = False Then
                                Exit Select
                            End If
                            If approvalStatus = 3 AndAlso currentListSettings.EnableMinorVersions Then
                                Exit Select
                            End If
                            Try
                                ' If either column write throws, only the approval text is retried
                                ' once, with TryCorrectFieldValue's result deciding; the status is
                                ' not retried.
                                item(SharePointDefinition.ResourceStrings.SpApprovalStatus()) = approvalStatus
                                item(SharePointDefinition.ResourceStrings.SpApprovalStatusText()) = itemProperties(SharePointDefinition.ResourceStrings.SpApprovalStatusText())
                            Catch ex As Exception
                                Dim userValue As String = itemProperties(SharePointDefinition.ResourceStrings.SpApprovalStatusText())
                                If TryCorrectFieldValue(userValue, SharePointDefinition.ResourceStrings.SpApprovalStatusText(), ex.Message, SharePointDefinition.ResourceStrings.ApprovalTextInvalidValue()) Then
                                    item(SharePointDefinition.ResourceStrings.SpApprovalStatusText()) = userValue
                                End If
                            End Try
                            item.Update()
                    End Select
                End If

                ' This final ExecuteQuery sends any still-queued publish, approve or update
                ' together with the item load, then reads the item ID and author into the ByRef
                ' outputs.
                clientContext.Load(item)
                clientContext.ExecuteQuery()
                ItemId = item(SharePointDefinition.ResourceStrings.SpItemId())
                userFieldValue = item(SharePointDefinition.ResourceStrings.SPAuthor())

            Catch ex As ServerException
                ' Writes the versioning, minor-version and moderation settings from the list
                ' definition back onto the list. Any failure of this attempt is discarded so the
                ' original error is the one reported.
                Try
                    o365List.EnableVersioning = currentListSettings.EnableVersioning
                    o365List.EnableMinorVersions = currentListSettings.EnableMinorVersions
                    o365List.EnableModeration = currentListSettings.EnableModeration
                    o365List.Update()
                    clientContext.ExecuteQuery()
                Catch exp As Exception

                End Try
                ' When the server supplied an error value it becomes the thrown message; otherwise
                ' the exception's own message is used. Each case logs under its own header and
                ' message.
                If ex.ServerErrorValue IsNot Nothing Then
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.PostHeader(), SharePointDefinition.ResourceStrings.LibraryServerExceptionCustomMessage(),
                                                        fileName, fileFolder, ex.Message, ex.ServerErrorValue)
                    Throw New Exception(ex.ServerErrorValue)
                Else
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.UploadHeader(), SharePointDefinition.ResourceStrings.LibraryServerException(),
                                                        fileName, fileFolder, ex.Message)
                    Throw New Exception(ex.Message)
                End If
            Catch ex As Net.WebException
                Try
                    o365List.EnableVersioning = currentListSettings.EnableVersioning
                    o365List.EnableMinorVersions = currentListSettings.EnableMinorVersions
                    o365List.EnableModeration = currentListSettings.EnableModeration
                    o365List.Update()
                    clientContext.ExecuteQuery()
                Catch exp As Exception

                End Try
                ' When an HTTP response is present, its body is read and thrown as the message if
                ' it is non-empty; otherwise the WebException message is rethrown.
                If ex.Response IsNot Nothing Then
                    Using httpWebResponse As Net.HttpWebResponse = ex.Response
                        Dim streamResponse As System.IO.Stream = httpWebResponse.GetResponseStream()
                        Using [stream] As New System.IO.StreamReader(streamResponse)
                            Dim customMessage As String = [stream].ReadToEnd()
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.UploadHeader(), SharePointDefinition.ResourceStrings.LibraryExceptionCustomMessage(),
                                                            fileName, fileFolder, ex.Message)
                            If (Not String.IsNullOrEmpty(customMessage)) Then
                                Throw New Exception(customMessage)
                            Else
                                Throw New Exception(ex.Message)
                            End If
                        End Using
                    End Using
                Else
                    Throw New Exception(ex.Message)
                End If
            Catch ex As Exception
                ' Any other failure is logged and rethrown with only its message, so the original
                ' exception type and stack trace are not passed on.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.UploadHeader(), SharePointDefinition.ResourceStrings.LibraryException(),
                                                        fileName, fileFolder, ex.Message)
                Throw New Exception(ex.Message)
            Finally

            End Try
        End Using
        ' Reached only when no exception escaped, so the result is always True.
        Return True
    End Function
    ''' <summary>
    ''' Check in a library file with a comment
    ''' </summary>
    Friend Function CheckInFile(ByVal siteItemToRead As SharePointWeb, ByVal pdDirectorypath As String,
                                       ByVal pdCheckInComment As String, ByVal pdCheckinType As CheckinType) As Boolean
        ' bln and massge carry the failure past the Finally, so the context is disposed before the
        ' exception is rethrown.
        Dim bln As Boolean = True
        Dim massge As String = String.Empty
        Dim path As String = String.Empty
        Dim spfile As Microsoft.SharePoint.Client.File = Nothing
        Dim clientContext As ClientContext = Nothing
        Try
            clientContext = siteItemToRead.Sites2010.ReturnClientContext(siteItemToRead.SiteUrl)
            ' Adds the LeftSlash prefix when missing, so the path is server-relative as
            ' GetFileByServerRelativeUrl expects.
            path = IIf(pdDirectorypath.StartsWith(SharePointDefinition.ResourceStrings.LeftSlash()),
                       pdDirectorypath, String.Concat(SharePointDefinition.ResourceStrings.LeftSlash(), pdDirectorypath))
            spfile = clientContext.Web.GetFileByServerRelativeUrl(path)
            ' Queued only; the check-in, including any server-side rejection such as a file that
            ' is not checked out, happens at ExecuteQuery.
            spfile.CheckIn(pdCheckInComment, pdCheckinType)
            clientContext.ExecuteQuery()
        Catch ex As Exception
            massge = ex.Message
            ' path is still empty here if the context could not be created before the error.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.UploadHeader(), SharePointDefinition.ResourceStrings.LibraryCheckInMessage(), path, ex.Message)
            bln = False
        Finally
            If clientContext IsNot Nothing Then clientContext.Dispose()
        End Try
        ' Rethrown as a new Exception with only the message; the error was already logged above.
        If Not bln Then Throw New Exception(massge)
        Return True
    End Function
    ''' <summary>
    ''' Check out a library file
    ''' </summary>
    Friend Function CheckOutFile(ByVal siteItemToRead As SharePointWeb, ByVal pdDirectorypath As String) As Boolean
        ' Same pattern as CheckInFile: record the failure, dispose the context in Finally, then
        ' throw its message.
        Dim bln As Boolean = True
        Dim massge As String = String.Empty
        Dim path As String = String.Empty
        Dim spfile As Microsoft.SharePoint.Client.File = Nothing
        Dim clientContext As ClientContext = Nothing
        Try
            clientContext = siteItemToRead.Sites2010.ReturnClientContext(siteItemToRead.SiteUrl)
            path = IIf(pdDirectorypath.StartsWith(SharePointDefinition.ResourceStrings.LeftSlash()),
                       pdDirectorypath, String.Concat(SharePointDefinition.ResourceStrings.LeftSlash(), pdDirectorypath))
            spfile = clientContext.Web.GetFileByServerRelativeUrl(path)
            ' Queued only; the server performs the check-out during ExecuteQuery, where a failure
            ' surfaces as an exception.
            spfile.CheckOut()
            clientContext.ExecuteQuery()
        Catch ex As Exception
            bln = False
            massge = ex.Message
            ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.UploadHeader(), SharePointDefinition.ResourceStrings.LibraryCheckOutMessage(), path, ex.Message)
        Finally
            If clientContext IsNot Nothing Then clientContext.Dispose()
        End Try
        ' Only the message survives; the original exception type is not passed on.
        If Not bln Then Throw New Exception(massge)
        Return True
    End Function
    ''' <summary>
    ''' Undo the check-out of a library file
    ''' </summary>
    Friend Function UndoCheckOutFile(ByVal siteItemToRead As SharePointWeb, ByVal pdDirectorypath As String) As Boolean
        ' Same capture-dispose-rethrow pattern, so the returned bln is True whenever the function
        ' returns.
        Dim bln As Boolean = True
        Dim massge As String = String.Empty
        Dim path As String = String.Empty
        Dim spfile As Microsoft.SharePoint.Client.File = Nothing
        Dim clientContext As ClientContext = Nothing
        Try
            clientContext = siteItemToRead.Sites2010.ReturnClientContext(siteItemToRead.SiteUrl)
            path = IIf(pdDirectorypath.StartsWith(SharePointDefinition.ResourceStrings.LeftSlash()),
                       pdDirectorypath, String.Concat(SharePointDefinition.ResourceStrings.LeftSlash(), pdDirectorypath))
            spfile = clientContext.Web.GetFileByServerRelativeUrl(path)
            ' Discards the pending check-out on the server when the query runs. Failures are
            ' reported through the catch below.
            spfile.UndoCheckOut()
            clientContext.ExecuteQuery()
        Catch ex As Exception
            bln = False
            massge = ex.Message
            ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.UploadHeader(), SharePointDefinition.ResourceStrings.LibraryUndoCheckOutMessage(), path, ex.Message)
        Finally
            If clientContext IsNot Nothing Then clientContext.Dispose()
        End Try
        If Not bln Then Throw New Exception(massge)
        Return bln
    End Function
    ''' <summary>
    ''' Delete library item 
    ''' </summary>
    Friend Function DeleteFile(ByVal siteItemToRead As SharePointWeb, ByVal pdDirectorypath As String) As Boolean

        ' itemUrl is never assigned or read; the file is found from path only.
        Dim bln As Boolean = True
        Dim massge As String = String.Empty
        Dim itemUrl As String = String.Empty
        Dim path As String = String.Empty
        Dim spfile As Microsoft.SharePoint.Client.File = Nothing
        Dim clientContext As ClientContext = Nothing
        Try
            clientContext = siteItemToRead.Sites2010.ReturnClientContext(siteItemToRead.SiteUrl)
            path = IIf(pdDirectorypath.StartsWith(SharePointDefinition.ResourceStrings.LeftSlash()),
                       pdDirectorypath, String.Concat(SharePointDefinition.ResourceStrings.LeftSlash(), pdDirectorypath))
            spfile = clientContext.Web.GetFileByServerRelativeUrl(path)
            ' DeleteObject is queued and sent by ExecuteQuery, which is where a missing file
            ' raises the error logged below.
            spfile.DeleteObject()
            clientContext.ExecuteQuery()
        Catch ex As Exception
            bln = False
            massge = ex.Message
            ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.UploadHeader(), SharePointDefinition.ResourceStrings.LibraryDeleteItem(), path, ex.Message)
        Finally
            If clientContext IsNot Nothing Then clientContext.Dispose()
        End Try
        ' Throws only after the context was disposed in Finally, so a failed delete never leaves
        ' the context open.
        If Not bln Then Throw New Exception(massge)
        Return bln

    End Function
#End Region

End Class
End Namespace
