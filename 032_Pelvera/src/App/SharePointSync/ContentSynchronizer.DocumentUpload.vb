' Uploads one document into a SharePoint library through the client object model, copies metadata
' values onto its list item, and creates or updates a wiki page template with one field value.
' UploadDocument relaxes list settings (forced check-out, and for moderation status 0 also
' versioning and moderation), queues the upload and the field writes on one ClientContext, and
' sends them with ExecuteQuery. It then puts the list settings back from the ListDefinition, both
' on success and in each error handler. Failures are logged and rethrown as plain Exceptions
' carrying the server error value, the response body or the original message. EnsureTemplateFile
' follows the same context pattern for the template page.
Imports System.Collections.Specialized
Imports System.IO
Imports System.Net
Imports System.Text
Imports Microsoft.SharePoint.Client
Imports Pelvera.Windows.Application.Logging
Imports Res = SharePointDefinition.ResourceStrings

Namespace App.SharePointSync
Partial Public Class ContentSynchronizer

    ''' <summary>
    ''' Returns True when the upload and metadata pass complete, or when a ServerException's message
    ''' matches Res.IgnoredServerError and the list settings were restored; other failures are
    ''' logged and rethrown. primaryValue and secondaryValue receive two fields of the loaded item.
    ''' metadata is changed in place, because excluded keys are removed from the caller's
    ''' collection. A non-empty checkInComment makes the file be checked out before the edits and
    ''' checked in with that comment; an empty one skips both. dateFields and urlFields are looked
    ''' up for every non-empty value, so they must not be Nothing then. reservedFlag1 and
    ''' reservedFlag2 are not read here.
    ''' </summary>
    Friend Function UploadDocument(ByVal web As SiteManagement.SharePointWeb, ByVal fileName As String, ByVal content As Stream, ByVal folderUrl As String, ByVal listDefinition As SiteManagement.ListDefinition, ByVal metadata As NameValueCollection, ByVal dateFields As Dictionary(Of String, DateTimeKind), ByVal urlFields As List(Of String), ByRef primaryValue As String, ByRef secondaryValue As String, ByVal reservedFlag1 As Boolean, ByVal reservedFlag2 As Boolean, Optional ByVal checkInComment As String = "") As Boolean

        ' Declared outside the Using and Try so the three error handlers can reset this list's
        ' settings; it is assigned before the first round trip.
        Dim targetList As Microsoft.SharePoint.Client.List = Nothing

        ' Every query in the method, the file upload included, runs on this one context, which is
        ' disposed whether the method returns or throws.
        Using context As ClientContext = web.ContextProvider.CreateContext(web.SiteUrl)

            ' A folder URL without a leading Res.PathSeparator gets one prepended, so the folder
            ' lookup and the file URL are both server-relative; a URL that already has one is left
            ' alone.
            If Not folderUrl.StartsWith(Res.PathSeparator()) Then

                folderUrl = Res.PathSeparator() & folderUrl

            End If

            Dim documentUrl As String = folderUrl & Res.PathSeparator() & fileName

            Dim statusFieldFound As Boolean = False

            Dim item As ListItem

            Try

                ' First round trip: the list is loaded so its settings can be changed now and
                ' restored later.
                context.Load(context.Web.Lists)
                targetList = context.Web.Lists.GetById(listDefinition.ListId)
                context.Load(targetList)
                context.ExecuteQuery()

                ' Schema logging has its own Try, so a failure there only writes the exception
                ' message to the log instead of stopping the upload.
                Try
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Res.LogSource(), Res.ListSchemaMessage(), listDefinition.ListSchemaXml.OuterXml)
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Res.LogSource(), Res.ListSchemaMessage(), ex.Message)
                End Try

                ' When the list forces check-out, that requirement is switched off for the upload
                ' and set back near the end or in the error handlers. The Else branch sends an
                ' Update with no changed properties.
                If listDefinition.ForceCheckout Then
                    targetList.ForceCheckout = False
                    targetList.Update()
                    context.ExecuteQuery()
                Else
                    targetList.Update()
                    context.ExecuteQuery()
                End If

                Dim uploadedFile As Microsoft.SharePoint.Client.File
                Dim folder As Folder
                ' -1 means no moderation status was computed; it stays -1 when listDefinition has
                ' moderation off or metadata has no status key, and the moderation steps after the
                ' upload are then skipped.
                Dim moderationStatus As Integer = -1

                ' Holds the last field written successfully; after the loop it selects the single
                ' field passed to ValidateUpdateListItem.
                Dim lastFieldName As String = ""

                ' Overwrite = True replaces a file already at that URL instead of failing.
                Dim creationInfo As New FileCreationInformation()
                creationInfo.ContentStream = content
                creationInfo.Url = documentUrl
                creationInfo.Overwrite = True

                folder = context.Web.GetFolderByServerRelativeUrl(folderUrl)
                ' Files.Add and the following loads are only queued; the content is sent at the
                ' next ExecuteQuery, in the check-in block or at the final item load, so content
                ' must stay open and readable until then.
                uploadedFile = folder.Files.Add(creationInfo)

                context.Load(uploadedFile)

                ' Check-out is tied to a non-empty checkInComment so it pairs with the check-in
                ' further down; errors raised here are logged and the upload goes on.
                Try
                    If Not String.IsNullOrEmpty(checkInComment) Then
                        uploadedFile.CheckOut()

                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Res.CheckOutLogSource(), Res.ErrorDetailFormat(), Res.CheckOutErrorLabel(), ex.Message)
                End Try

                ' All field writes go to this item and travel in the same batch as the upload.
                item = uploadedFile.ListItemAllFields
                ' With no metadata, the field pass, check-in and validation are skipped, and only
                ' the upload and the item load run.
                If metadata IsNot Nothing Then
                    ' The keys named by Res.ExcludedField1 to ExcludedField11 are dropped so the
                    ' loop never writes them; removing an absent key does nothing.
                    metadata.Remove(Res.ExcludedField1())
                    metadata.Remove(Res.ExcludedField2())

                    metadata.Remove(Res.ExcludedField3())
                    metadata.Remove(Res.ExcludedField4())
                    metadata.Remove(Res.ExcludedField5())
                    metadata.Remove(Res.ExcludedField6())
                    metadata.Remove(Res.ExcludedField7())
                    metadata.Remove(Res.ExcludedField8())
                    metadata.Remove(Res.ExcludedField9())
                    metadata.Remove(Res.ExcludedField10())
                    metadata.Remove(Res.ExcludedField11())
                    ' The status text is converted only when the list uses moderation and metadata
                    ' carries the field; GetModerationStatusValue maps it through
                    ' listDefinition.ChoiceValues.
                    If (metadata.AllKeys.Contains(Res.ModerationStatusField()) AndAlso listDefinition.EnableModeration) Then
                        moderationStatus = GetModerationStatusValue(metadata.Item(Res.ModerationStatusField()), listDefinition.ChoiceValues)
                    End If
                    ' For status 0 the status and comments are written before the other fields,
                    ' and versioning and moderation are switched off on the list; these changes
                    ' are only queued, and the settings are restored from listDefinition after the
                    ' upload.
                    If listDefinition.EnableModeration AndAlso moderationStatus = 0 Then
                        Try


                            item(Res.ModerationStatusField()) = moderationStatus
                            item.Item(Res.ModerationCommentsField()) = metadata.Item(Res.ModerationCommentsField())
                        Catch ex As Exception
                            Dim correctedValue As String = metadata.Item(Res.ModerationCommentsField())
                            If TryCorrectFieldValue(correctedValue, Res.ModerationCommentsField(), ex.Message, Res.ModerationCommentsLabel()) Then
                                item.Item(Res.ModerationCommentsField()) = correctedValue
                            End If
                        End Try
                        item.Update()

                        targetList.EnableVersioning = False
                        targetList.EnableModeration = False

                        targetList.Update()
                    End If

                    ' Each remaining key is logged with its value, then handled by the first
                    ' matching branch: moderation fields, the keyword source field, date fields,
                    ' URL fields or a plain write; empty values go to the clearing branch.
                    For Each fieldName As String In metadata.Keys

                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Res.LogSource(), Res.FieldValueMessage(), fieldName, metadata.Item(fieldName))
                        If Not String.IsNullOrEmpty(metadata.Item(fieldName)) Then
                            ' Moderation status and comments are not written in this loop; the
                            ' steps before and after it handle them.
                            If (([String].Equals(fieldName, Res.ModerationStatusField(), StringComparison.InvariantCultureIgnoreCase) Or [String].Equals(fieldName, Res.ModerationCommentsField(), StringComparison.InvariantCultureIgnoreCase))) Then
                                statusFieldFound = True
                            ElseIf [String].Equals(fieldName, Res.KeywordSourceField(), StringComparison.InvariantCultureIgnoreCase) Then
                                ' The keyword source text is split into distinct keywords, joined
                                ' with Res.KeywordSeparator, prefixed with Res.KeywordPrefix and
                                ' written to Res.KeywordTargetField; the source field then also
                                ' gets its raw value.
                                Dim keywordText As String = metadata.Item(fieldName)
                                Dim keywordList As String = String.Empty
                                Dim keywords As New List(Of String)
                                Dim buffer As New StringBuilder()
                                Dim insideKeyword As Boolean = False
                                ' KeywordStart begins collecting, KeywordEnd stores the buffer
                                ' once per distinct text and clears it, and characters in between
                                ' are collected. A separator right after text equal to
                                ' Res.KeywordIgnored discards that text and stops collecting; any
                                ' other separator is simply not collected. With S, E and P as
                                ' start, end and separator, "SaESbESaE" gives a and b, so the
                                ' target gets prefix + "a" + P + "b". Each marker is compared with
                                ' a single character, so it matches only when its string is one
                                ' character long.
                                For index As Integer = 0 To keywordText.Length - 1
                                    Dim character As Char = keywordText.Chars(index)
                                    If CStr(character) = Res.KeywordStart() Then
                                        insideKeyword = True
                                    ElseIf CStr(character) = Res.KeywordSeparator() Then
                                        If [String].Equals(buffer.ToString(), Res.KeywordIgnored()) Then
                                            buffer.Clear()
                                            insideKeyword = False
                                        End If
                                    ElseIf CStr(character) = Res.KeywordEnd() Then
                                        insideKeyword = False
                                        If Not keywords.Contains(buffer.ToString()) Then
                                            keywords.Add(buffer.ToString())
                                        End If

                                        buffer.Clear()
                                    ElseIf insideKeyword = True Then
                                        buffer.Append(character)
                                    End If
                                Next

                                ' Keywords are joined in first-seen order; keywordList starts
                                ' empty, so the first one gets no leading separator.
                                For Each keyword As String In keywords
                                    If String.IsNullOrEmpty(keywordList) Then
                                        keywordList = keyword
                                    Else
                                        keywordList = keywordList & Res.KeywordSeparator() & keyword
                                    End If
                                Next
                                Dim keywordValue As String = Res.KeywordPrefix() & keywordList

                                Try

                                    item.Item(Res.KeywordTargetField()) = keywordValue


                                Catch ex As Exception
                                    If TryCorrectFieldValue(keywordValue, Res.KeywordTargetField(), ex.Message, Res.KeywordTargetLabel()) Then
                                        item.Item(Res.KeywordTargetField()) = keywordValue
                                    End If

                                End Try


                                ' The raw source value is written to its own field after the
                                ' derived keyword field, and a success there updates
                                ' lastFieldName.
                                Try

                                    item.Item(fieldName) = metadata.Item(fieldName)
                                    lastFieldName = fieldName

                                Catch ex As Exception
                                    Dim correctedValue As String = metadata.Item(fieldName)
                                    If TryCorrectFieldValue(correctedValue, fieldName, ex.Message, Res.KeywordSourceLabel()) Then
                                        item.Item(fieldName) = correctedValue
                                        lastFieldName = fieldName
                                    End If

                                End Try
                            ElseIf dateFields.ContainsKey(fieldName) Then

                                ' Values are parsed with CultureInfo.CurrentCulture. When parsing
                                ' fails, parsedDate becomes DateTime.MinValue, not the
                                ' DateTime.Now default, because TryParse always assigns its
                                ' result.
                                Dim culture As New Globalization.CultureInfo(listDefinition.LocaleId)
                                Dim parsedDate As DateTime = DateTime.Now

                                DateTime.TryParse(metadata.Item(fieldName), System.Globalization.CultureInfo.CurrentCulture, Globalization.DateTimeStyles.None, parsedDate)
                                ' Created, Modified and Res.UtcDateField keep their ticks and are
                                ' marked UTC without conversion, so a parsed 10:00 is sent as
                                ' 10:00 UTC; other date fields are marked Local. Only the Local
                                ' branch updates lastFieldName, so these three never become the
                                ' validation field.
                                If [String].Equals(Res.CreatedField(), fieldName, StringComparison.InvariantCultureIgnoreCase) Or [String].Equals(Res.ModifiedField(), fieldName, StringComparison.InvariantCultureIgnoreCase) Or [String].Equals(Res.UtcDateField(), fieldName, StringComparison.InvariantCultureIgnoreCase) Then
                                    parsedDate = New DateTime(parsedDate.Ticks, DateTimeKind.Utc)
                                Else
                                    parsedDate = New DateTime(parsedDate.Ticks, DateTimeKind.Local)

                                    lastFieldName = fieldName

                                End If
                                item.Item(fieldName) = parsedDate

                            ElseIf urlFields.Contains(fieldName) Then

                                ' The value is split into address and description in one of two
                                ' ways; any failure inside is logged and the field is skipped,
                                ' leaving lastFieldName unchanged.
                                Try
                                    Dim urlValue As New FieldUrlValue()
                                    Dim rawValue As String = metadata.Item(fieldName)

                                    Dim url As String = rawValue
                                    Dim description As String = rawValue

                                    ' If the marker is at index 10 of a 20-character value, the
                                    ' URL is characters 0 to 9 and the description starts at index
                                    ' 12, is trimmed and loses its last character.
                                    Dim separatorIndex As Integer = rawValue.IndexOf(Res.UrlDescriptionMarker())

                                    If separatorIndex <> -1 AndAlso rawValue.Length >= separatorIndex Then


                                        url = rawValue.Substring(0, separatorIndex)
                                        description = rawValue.Substring(separatorIndex + 2).Trim()
                                        description = description.Substring(0, description.Length - 1)
                                        urlValue.Url = url
                                        urlValue.Description = description
                                        item.Item(fieldName) = urlValue

                                    ElseIf rawValue.IndexOf(Res.UrlCommaMarker()) <> -1 Then
                                        If rawValue.Split(",").Length = 2 Then

                                            Try

                                                url = rawValue.Split(",")(0)

                                                description = rawValue.Split(",")(1).Trim()

                                            Catch ex As Exception
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog(Res.LogSource(), Res.UrlSplitErrorFormat(), Res.UrlSplitErrorLabel(), rawValue, ex.Message)

                                            End Try
                                            urlValue.Url = url
                                            urlValue.Description = description
                                            item.Item(fieldName) = urlValue
                                        Else
                                            item.Item(fieldName) = metadata.Item(fieldName)

                                        End If
                                    Else
                                        item.Item(fieldName) = metadata.Item(fieldName)

                                    End If

                                    lastFieldName = fieldName
                                Catch ex As Exception
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Res.LogSource(), Res.ErrorDetailFormat(), Res.UrlFieldErrorLabel(), ex.Message)

                                End Try
                            Else

                                ' All other fields take the string as is. Editor and Author writes
                                ' do not update lastFieldName, so neither becomes the validation
                                ' field.
                                Try


                                    item.Item(fieldName) = metadata.Item(fieldName)

                                    If Not String.Equals(fieldName, Res.EditorField(), StringComparison.InvariantCultureIgnoreCase) AndAlso Not String.Equals(fieldName, Res.AuthorField(), StringComparison.InvariantCultureIgnoreCase) Then
                                        lastFieldName = fieldName
                                    End If

                                Catch ex As Exception
                                    Dim correctedValue As String = metadata.Item(fieldName)
                                    If TryCorrectFieldValue(correctedValue, fieldName, ex.Message, Res.FieldValueLabel()) Then
                                        item.Item(fieldName) = correctedValue
                                        lastFieldName = fieldName

                                    End If

                                End Try
                            End If

                        Else

                            ' An empty value clears the field only when listDefinition knows it,
                            ' it is writable and visible, and it is not a moderation field: date
                            ' fields get a null DateTime? and others an empty string. Unknown,
                            ' read-only or hidden fields are left as they are.
                            If listDefinition.Fields(fieldName) IsNot Nothing AndAlso Not listDefinition.Fields(fieldName).IsReadOnly AndAlso Not listDefinition.Fields(fieldName).IsHidden AndAlso Not [String].Equals(fieldName, Res.ModerationStatusField(), StringComparison.InvariantCultureIgnoreCase) AndAlso Not [String].Equals(fieldName, Res.ModerationCommentsField(), StringComparison.InvariantCultureIgnoreCase) Then

                                If dateFields.ContainsKey(fieldName) Then
                                    item.Item(fieldName) = New DateTime?

                                Else

                                    item.Item(fieldName) = String.Empty

                                End If
                                lastFieldName = fieldName

                            End If
                        End If


                    Next fieldName

                    ' With a check-in comment, this round trip sends everything queued so far: the
                    ' upload, the field writes and the check-in with OverwriteCheckIn. A failure
                    ' is logged and processing continues.
                    If Not String.IsNullOrEmpty(checkInComment) Then
                        Try
                            item.Update()

                            uploadedFile.CheckIn(checkInComment, CheckinType.OverwriteCheckIn)

                            context.Load(item)
                            context.ExecuteQuery()
                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Res.LogSource(), Res.CheckInErrorMessage(), ex.Message)
                        End Try
                        ' Author and Created are set again after the check-in, with Created parsed
                        ' and marked UTC as in the loop; these writes reach the server with the
                        ' validation update below, and errors are only logged.
                        Try


                            If metadata.Item(Res.AuthorField()) IsNot Nothing Then
                                item.Item(Res.AuthorField()) = metadata.Item(Res.AuthorField())
                            End If
                            If metadata.Item(Res.CreatedField()) IsNot Nothing Then
                                Dim culture As New Globalization.CultureInfo(listDefinition.LocaleId)
                                Dim parsedDate As DateTime = DateTime.Now

                                DateTime.TryParse(metadata.Item(Res.CreatedField()), System.Globalization.CultureInfo.CurrentCulture, Globalization.DateTimeStyles.None, parsedDate)
                                parsedDate = New DateTime(parsedDate.Ticks, DateTimeKind.Utc)
                                item.Item(Res.CreatedField()) = parsedDate
                            End If


                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Res.LogSource(), Res.AuthorUpdateErrorMessage(), ex.Message)
                        End Try

                    End If
                    ' ValidateUpdateListItem gets a single field, the last one written or
                    ' Res.DefaultValidationField when none was, with the new-document flag True;
                    ' the list stays empty when listDefinition does not know that field.
                    Dim updateValues As New List(Of ListItemFormUpdateValue)()
                    If String.IsNullOrEmpty(lastFieldName) Then
                        lastFieldName = Res.DefaultValidationField()
                    End If
                    If listDefinition.Fields(lastFieldName) IsNot Nothing Then
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Res.LogSource(), Res.ValidationFieldMessage(), lastFieldName)
                        ' Both properties are set late-bound through CallByName, using the names
                        ' in Res.FieldNameProperty and Res.FieldValueProperty, with the value the
                        ' item currently holds for that field.
                        Dim updateValue As Object = New ListItemFormUpdateValue()
                        CallByName(updateValue, Res.FieldNameProperty(), CallType.Let, lastFieldName)
                        CallByName(updateValue, Res.FieldValueProperty(), CallType.Let, item.Item(lastFieldName))
                        updateValues.Add(CType(updateValue, ListItemFormUpdateValue))
                    End If
                    item.ValidateUpdateListItem(updateValues, True, "")

                End If

                ' Sends everything still queued and loads the item, so the result fields read at
                ' the end hold server values; without metadata this is the round trip that uploads
                ' the file.
                context.Load(item)
                context.ExecuteQuery()


                ' For status 0, versioning, minor versions and moderation are restored from
                ' listDefinition. For other computed statuses, status 3 with versioning and minor
                ' versions, or status 2 with versioning and no minor versions, leaves the item as
                ' it is; any other combination writes status and comments again and sends them.
                If listDefinition.EnableModeration Then
                    If Not (moderationStatus = -1) Then
                        If moderationStatus = 0 Then
                            targetList.EnableModeration = listDefinition.EnableModeration
                            targetList.EnableMinorVersions = listDefinition.EnableMinorVersions
                            targetList.EnableVersioning = listDefinition.EnableVersioning
                            targetList.Update()
                            context.ExecuteQuery()

                        Else
                            If moderationStatus = 3 AndAlso listDefinition.EnableVersioning AndAlso listDefinition.EnableMinorVersions Then
                                'ok
                            ElseIf moderationStatus = 2 AndAlso listDefinition.EnableVersioning AndAlso Not listDefinition.EnableMinorVersions Then
                                'ok

                            Else

                                Try
                                    item.Item(Res.ModerationStatusField()) = moderationStatus
                                    item.Item(Res.ModerationCommentsField()) = metadata.Item(Res.ModerationCommentsField())
                                Catch ex As Exception
                                    Dim correctedValue As String = metadata.Item(Res.ModerationCommentsField())

                                    If TryCorrectFieldValue(correctedValue, Res.ModerationCommentsField(), ex.Message, Res.ModerationCommentsLabel()) Then
                                        item.Item(Res.ModerationCommentsField()) = correctedValue
                                    End If
                                End Try
                                item.Update()
                                context.ExecuteQuery()
                            End If
                        End If

                    End If
                End If

                ' Forced check-out is switched back on when listDefinition asks for it; if it was
                ' off, it was never changed.
                If listDefinition.ForceCheckout Then
                    targetList.ForceCheckout = listDefinition.ForceCheckout
                    targetList.Update()
                    context.ExecuteQuery()

                End If
                ' Both results come from the item loaded above.
                primaryValue = item.Item(Res.FirstResultField())
                secondaryValue = item.Item(Res.SecondResultField())

                Return True
            Catch ex As ServerException


                ' The ServerException path restores all four settings first; the ignored-error
                ' check sits inside the same Try, so it returns True only when that restore
                ' succeeded.
                Try
                    targetList.ForceCheckout = listDefinition.ForceCheckout
                    targetList.EnableVersioning = listDefinition.EnableVersioning
                    targetList.EnableMinorVersions = listDefinition.EnableMinorVersions
                    targetList.EnableModeration = listDefinition.EnableModeration
                    targetList.Update()
                    context.ExecuteQuery()
                    If ex.ServerErrorValue IsNot Nothing Then
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Res.LogSource(), Res.ServerErrorFormat(), Res.ServerErrorLabel(), ex.Message, ex.ServerErrorCode, ex.ServerErrorValue)
                    Else
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Res.LogSource(), Res.ServerErrorFormat(), Res.ServerErrorLabel(), ex.Message, ex.ServerErrorCode)

                    End If
                    If ex.InnerException IsNot Nothing Then
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Res.LogSource(), Res.ServerErrorFormat(), Res.InnerErrorLabel(), ex.InnerException.Message, ex.InnerException.StackTrace)
                    End If
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Res.LogSource(), Res.ServerErrorFormat(), Res.StackTraceLabel(), ex.StackTrace)
                    If [String].Equals(ex.Message, Res.IgnoredServerError(), StringComparison.InvariantCultureIgnoreCase) Then
                        Return True
                    End If
                Catch restoreEx As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Res.LogSource(), Res.ErrorDetailFormat(), Res.ServerErrorLabel(), restoreEx.Message)
                End Try
                ' The rethrown exception carries only the server error value, or the message when
                ' there is none; the type, error code and stack reach only the log.
                If ex.ServerErrorValue IsNot Nothing Then
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Res.ServerLogSource(), Res.UploadServerErrorFormat(), fileName, folderUrl, ex.Message, ex.ServerErrorValue)

                    Throw New Exception(ex.ServerErrorValue)
                Else
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Res.LogSource(), Res.UploadErrorFormat(), fileName, folderUrl, ex.Message)
                    Throw New Exception(ex.Message)
                End If
            Catch webEx As WebException

                Try
                    targetList.ForceCheckout = listDefinition.ForceCheckout
                    targetList.EnableVersioning = listDefinition.EnableVersioning
                    targetList.EnableMinorVersions = listDefinition.EnableMinorVersions
                    targetList.EnableModeration = listDefinition.EnableModeration
                    targetList.Update()
                    context.ExecuteQuery()

                Catch restoreEx As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Res.LogSource(), Res.ErrorDetailFormat(), Res.ServerErrorLabel(), restoreEx.Message)
                End Try
                ' When the server sent a response, its body is read and becomes the message of the
                ' rethrown exception, with webEx.Message as fallback for an empty body; the Using
                ' blocks close the response and stream.
                If webEx.Response IsNot Nothing Then

                    Dim responseText As String
                    Using response As HttpWebResponse = CType(webEx.Response, HttpWebResponse)
                        Using responseStream As Stream = response.GetResponseStream()
                            Using reader As New StreamReader(responseStream)
                                responseText = reader.ReadToEnd()
                            End Using
                        End Using
                    End Using


                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Res.LogSource(), Res.UploadWebErrorFormat(), fileName, folderUrl, webEx.Message)
                    If String.IsNullOrEmpty(responseText) Then
                        Throw New Exception(webEx.Message)
                    Else
                        Throw New Exception(responseText)
                    End If

                Else

                    ' Without a response only the message is rethrown.
                    Throw New Exception(webEx.Message)
                End If
            Catch ex As Exception
                ' Like the two handlers above, this one restores the list settings first.
                Try
                    targetList.ForceCheckout = listDefinition.ForceCheckout
                    targetList.EnableVersioning = listDefinition.EnableVersioning
                    targetList.EnableMinorVersions = listDefinition.EnableMinorVersions
                    targetList.EnableModeration = listDefinition.EnableModeration
                    targetList.Update()
                    context.ExecuteQuery()
                Catch restoreEx As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Res.LogSource(), Res.ErrorDetailFormat(), Res.ServerErrorLabel(), restoreEx.Message)
                End Try
                ' Logs file, folder and message, then rethrows with the message only, dropping the
                ' exception type and stack.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Res.LogSource(), Res.UploadFailedFormat(), fileName, folderUrl, ex.Message)
                Throw New Exception(ex.Message)
            End Try
        End Using


    End Function

    ''' <summary>
    ''' Makes sure the page at linkRewriter.ServerRelativeUrl exists, adding it to the list's root
    ''' folder as a wiki page template when linkRewriter.FileExists is False, then writes fieldValue
    ''' to Res.TemplateTargetField on its item. Returns True on success; errors are logged with the
    ''' URL and rethrown as plain Exceptions. templateCreated reports whether the page was added.
    ''' </summary>
    Friend Function EnsureTemplateFile(ByVal web As SiteManagement.SharePointWeb, ByVal listDefinition As SiteManagement.ListDefinition, ByVal linkRewriter As SiteManagement.ResourceLinkRewriter, ByVal fieldValue As String, ByRef templateCreated As Boolean) As Boolean


        ' Reset first so it stays False whenever the method throws before the page is added.
        templateCreated = False
        Using context As ClientContext = web.ContextProvider.CreateContext(web.SiteUrl)

            Try

                ' The list is loaded so its root folder can receive a new page.
                Dim documentList As Microsoft.SharePoint.Client.List = context.Web.Lists.GetById(listDefinition.ListId)
                context.Load(documentList)
                context.ExecuteQuery()
                Dim versioningEnabled As Boolean = False
                Dim minorVersionsEnabled As Boolean = False

                versioningEnabled = documentList.EnableVersioning
                minorVersionsEnabled = documentList.EnableMinorVersions
                Dim templateFile As Microsoft.SharePoint.Client.File = Nothing

                ' FileExists comes from linkRewriter and is not checked against the server here,
                ' so it decides alone between adding the page and opening the existing one.
                If Not linkRewriter.FileExists Then

                    templateFile = documentList.RootFolder.Files.AddTemplateFile(linkRewriter.ServerRelativeUrl, TemplateFileType.WikiPage)

                Else

                    templateFile = context.Web.GetFileByServerRelativeUrl(linkRewriter.ServerRelativeUrl)

                End If

                context.ExecuteQuery()
                ' This is True only when a new page was added, and is set once the request has run.
                templateCreated = Not linkRewriter.FileExists
                ' The item is loaded before the write; the field change and Update are sent in a
                ' separate round trip.
                Dim templateItem As ListItem = templateFile.ListItemAllFields
                context.Load(templateItem)
                context.ExecuteQuery()
                templateItem(Res.TemplateTargetField()) = fieldValue
                templateItem.Update()

                context.ExecuteQuery()

                Return True

            Catch ex As Exception

                ErrorLog.ActiveErrorLogWriter.WriteToLog(Res.LogSource(), Res.TemplateFileErrorFormat(), ex.Message, linkRewriter.ServerRelativeUrl)
                ' Only the message is kept; the original exception type and stack are not passed
                ' on.
                Throw New Exception(ex.Message)

            End Try

        End Using
    End Function

End Class
End Namespace
