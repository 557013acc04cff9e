' GetCompiledValue turns one raw input string for this field into the forms used to write it to
' SharePoint, choosing the conversion from the field's Type text. Its return value is a message
' that is empty when nothing went wrong, and the two ByRef parameters carry the converted value
' and the RPC text. Some branches only reformat text. Others call the server to resolve the value:
' lookup IDs through GetIDForColumnValue, users through GetUserMetadata, place names through
' RequestManager.Rest.GetCoordinates and related-item URLs through
' RequestManager.Soap.GetRemoteObject. Multi-value branches collect their messages one per line
' and add the display name as a prefix once at the end.
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.Windows.Application.Text
Imports Pelvera.SharePoint.Remoting.Schema
Imports Microsoft.SharePoint.Client
Imports System.Text
Imports System.Globalization
Imports Pelvera.Windows.Application.Logging

Namespace Pelvera.SharePoint.Remoting

    Partial Public Class SPField

        ''' <summary>
        ''' Returns the value containing data corresponding to the data type of the field that can be passed to 
        ''' <see cref="SPListItem.ListItem"></see> for the <see cref="SPListItem.AddItem">AddItem </see> or 
        ''' <see cref="SPListItem.UpdateItem">UpdateItem</see> method.
        ''' </summary>
        ''' <param name="value">value to be converted into compiled format.</param>
        ''' <param name="compiledValue">the compiled value for providing to <see cref="SPListItem.UpdateItem">UpdateItem</see></param>
        ''' <param name="compiledRpcText">The compiled RpcText to be directly passed to the highest available RequestManager version of the fields's parentWeb.</param>
        Public Function GetCompiledValue(ByVal value As String, ByRef compiledValue As String, ByRef compiledRpcText As String) As String
            ' Only the RelatedItems branch reads rot, and it does so after passing it to
            ' GetRemoteObject to learn what kind of object each URL points to.
            Dim rot As RemoteObjectType
            Dim fldRW As Char
            Dim fldInternal As String = InternalName
            ' Both outputs and the message start empty, so a branch that assigns nothing leaves
            ' empty strings, not Nothing.
            GetCompiledValue = String.Empty
            ' The untouched input is kept so the Lookup, LookupMulti, User and UserMulti branches
            ' can set compiledValue only when resolution actually changed the text.
            Dim inputValue As String = value
            compiledValue = String.Empty
            compiledRpcText = String.Empty
            ' This one-letter type code becomes the first character of the pre-2013 RPC text, for
            ' example "B" for Boolean or "S" for strings.
            Dim rdtText As Char

            ' Selecting on a Boolean with only a True case means the renames below apply only to
            ' servers older than the SharePoint 2013 family.
            Select Case (ParentWeb.RequestManager.VersionFamily < SPVersionFamily.SharePoint2013)
                Case True
                    ' The comparisons ignore case and use the invariant culture, so "title" and
                    ' "TITLE" are both mapped.
                    If String.Compare("Title", fldInternal, True, CultureInfo.InvariantCulture) = 0 Then
                        fldInternal = "vti_title"
                    ElseIf String.Compare("Description", fldInternal, True, CultureInfo.InvariantCulture) = 0 Then
                        fldInternal = "vti_description"
                    ElseIf String.Compare("ImageCreateDate", fldInternal, True, CultureInfo.InvariantCulture) = 0 Then
                        fldInternal = "vti_imgdate"
                    ElseIf String.Compare("Expiration_x0020_Date", fldInternal, True, CultureInfo.InvariantCulture) = 0 Then
                        fldInternal = "vti_expiredate"
                    ElseIf String.Compare("Categories", fldInternal, True, CultureInfo.InvariantCulture) = 0 Then
                        fldInternal = "vti_categories"
                    End If
            End Select
            ' The rename to a vti_ name happens first, so on older servers it is the vti_ name
            ' that goes through the RPC-name conversion.
            fldInternal = RpcText.GetRpcInternalName(fldInternal)
            ' A writable Boolean field given "yes" on an older server ends up with the RPC text
            ' "BW|1".
            fldRW = IIf(ReadOnlyField, "R"c, "W"c)

            Select Case Type
                Case "Boolean"
                    rdtText = "B"c
                    ' Text outside the six recognised words, such as "maybe", leaves compiledValue
                    ' empty, but the unchanged text still reaches the RPC text.
                    Select Case value.ToLower().Trim()
                        Case "yes", "1", "true"
                            value = "1"
                            compiledValue = value
                        Case "no", "0", "false"
                            value = "0"
                            compiledValue = value
                    End Select
                Case "Integer", "Number", "Currency"
                    rdtText = "I"c
                    ' An empty input skips all parsing and leaves both value and compiledValue
                    ' empty, with no message.
                    Dim quantity As Double = 0
                    If Not String.IsNullOrEmpty(value) Then

                        ' Only trailing percent signs are removed. Parsing tries the invariant
                        ' culture without group separators first, then the list's own locale,
                        ' then the invariant culture with group separators.
                        value = value.Trim().TrimEnd(New Char() {"%"c})
                        ' Thousands separators are turned off for this first attempt, so "1,234"
                        ' fails here and falls through to the list locale. For example, "12.5%"
                        ' trims to "12.5" and parses as 12.5.
                        If Double.TryParse(value, NumberStyles.Any And Not NumberStyles.AllowThousands, CultureInfo.InvariantCulture, quantity) Then

                            ' For a percentage field, 12.5 becomes 0.125 and is written as
                            ' "0.125".
                            If Me.Percentage Then quantity = quantity / 100
                            ' The web service call fails if you call ToString() without specifying en-US.
                            value = quantity.ToString(CultureInfo.InvariantCulture)
                            compiledValue = value
                        Else

                            ' Try by culture format
                            Dim locale As New System.Globalization.CultureInfo(ParentList.Locale, False)
                            ' For a list whose locale uses a comma decimal and a dot group
                            ' separator, "1.234,5" parses to 1234.5 and is written as "1234.5".
                            If Double.TryParse(value, NumberStyles.Any, locale.NumberFormat, quantity) OrElse Double.TryParse(value, NumberStyles.Any, CultureInfo.InvariantCulture, quantity) Then
                                If Me.Percentage Then quantity = quantity / 100
                                value = quantity.ToString(CultureInfo.InvariantCulture)
                                compiledValue = value
                            Else
                                ' The rejected text is kept only for the message; value is
                                ' cleared, so the RPC text carries an empty value.
                                Dim oldvalue As String = value
                                value = String.Empty
                                compiledValue = ""
                                GetCompiledValue = "[" & DisplayName & "] - Invalid Number [" & oldvalue & "]."
                            End If

                        End If
                    End If
                ' Average ratings are passed through unchanged, with the type code "D".
                Case "AverageRating"
                    rdtText = "D"c
                    compiledValue = value
                Case "DateTime", "PublishingScheduleStartDateFieldType", "PublishingScheduleEndDateFieldType"
                    rdtText = "T"c
                    If Not String.IsNullOrEmpty(value) Then
                        ' Make sure that date is in ISO 8601 format and UTC

                        Dim truedate As DateTime
                        ' A blank mask falls back to DateTime.Parse with the current culture;
                        ' otherwise the input must match the trimmed mask exactly.
                        Dim mask As String = ParentList.DateTimeMask
                        Try
                            If mask.Trim = "" Then
                                truedate = DateTime.Parse(value)
                            Else
                                truedate = DateTime.ParseExact(value, mask.Trim(), System.Globalization.CultureInfo.InvariantCulture)
                            End If
                            ' Only older servers get the value rewritten. For 2013 and later,
                            ' parsing just checks the input, and the original text is sent.
                            If ParentWeb.RequestManager.VersionFamily < SPVersionFamily.SharePoint2013 Then
                                If ContainingList.DateTimeMetadataValueKind = DateTimeKind.Local Then
                                    ' The list's TimeZone value is added as minutes, so 60 turns
                                    ' 10:00 into 11:00, and only when the list reports local-kind
                                    ' metadata.
                                    truedate = truedate.AddMinutes(ContainingList.TimeZone)
                                End If
                                If ParentList.BaseType = SPListTemplateType.DocumentLibrary Then
                                    ' Document libraries take an RFC 1036 date string. Other lists
                                    ' take the sortable yyyy-MM-ddTHH:mm:ss form followed by a
                                    ' literal Z.
                                    value = HttpRequestManager.GetRFC1036DateString(truedate)
                                Else
                                    value = truedate.ToString("s") + "Z"
                                End If
                            End If
                        Catch ex As Exception
                            ' Any parse or format exception is turned into a message that includes
                            ' the exception text and the quoted input, and the value is cleared.
                            GetCompiledValue = "[" & DisplayName & "] - Invalid Date. " & ex.Message & " " & StringFormat.Quotes(value)
                            value = String.Empty
                        End Try
                    Else
                        value = String.Empty
                        ' An empty date produces a warning only when the list has not chosen to
                        ' suppress empty-value warnings.
                        If Not ParentList.SuppressWarningForEmptyValue Then GetCompiledValue = "[" & DisplayName & "] - Date value is null or empty"
                    End If
                    ' Unlike the number branch, every date outcome sets compiledValue, including
                    ' the empty and failed ones.
                    compiledValue = value
                Case "Choice", "OutcomeChoice"
                    rdtText = "S"c
                    If Not String.IsNullOrEmpty(value) Then
                        ' Clearing value first means each rejecting path below leaves it empty
                        ' unless a later step assigns it.
                        Dim valueString As String = value : value = String.Empty
                        Try
                            ' ";#Red;#" is split by the RPC helper into one element, "Red", which
                            ' is accepted as a single choice.
                            If valueString.StartsWith(";#") And valueString.EndsWith(";#") Then
                                Dim choiceValArr As String() = RpcText.SplitRpcMultiValueString(valueString)
                                If Not choiceValArr Is Nothing And choiceValArr.Length > 0 Then
                                    If choiceValArr.Length = 1 Then
                                        value = choiceValArr(0).Trim()
                                    Else
                                        ' ";#Red;#Blue;#" yields two elements. A message is set
                                        ' and value stays empty, so choice matching is skipped.
                                        GetCompiledValue = "The field value contains multiple values for a single choice data type - [" & FieldDisplayName & "]."
                                    End If
                                End If
                            Else
                                ' A semicolon anywhere after the first character, as in
                                ' "Red;Blue", is rejected for a single choice.
                                If valueString.IndexOf(";") > 0 Then
                                    GetCompiledValue = "The field value contains ' ; ' for a single choice data type - [" & FieldDisplayName & "]."
                                Else
                                    value = valueString.Trim()
                                End If
                            End If
                        Catch ex As Exception
                            ' If splitting throws, the raw text is kept and only logged, so it
                            ' still goes through choice matching below.
                            value = valueString
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPField", "GetCompiledValue", "Single choice parsing", ex.Message)
                        End Try

                        If value.Trim <> String.Empty Then
                            Dim evalValue As String = String.Empty
                            If value.IndexOf(";#", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
                                ' The reserved sequence only produces a log entry, and processing
                                ' continues with the value as it is.
                                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPField", "GetCompiledValue", "The choice field reserved character ';#' found in the value string. In general, it is not advisable to have this character in the value string", DisplayName, value)
                            End If

                            ' On a match, the text handed back through evalValue replaces the
                            ' input in both outputs, so the stored text comes from there.
                            If ContainsCaseInSensitive(Choices, value, evalValue) Then
                                compiledValue = evalValue
                                value = evalValue
                            ElseIf IsPossibleValueEmpty Then
                                compiledValue = value
                            ElseIf AllowMultiChoiceValuesInSingleChoice Then
                                compiledValue = value
                            Else
                                ' In the rejecting case, compiledValue stays empty and value is
                                ' cleared, so nothing is written for the field.
                                GetCompiledValue = "The '" & value & "' could not be assigned for the choice field [" & FieldDisplayName & "] since there is no matching value defined in the choice field definition."
                                value = ""
                            End If
                        End If
                    End If
                Case "MultiChoice"
                    rdtText = "S"c
                    Dim eval As String = String.Empty, noneval As String = String.Empty, evalValue As String = String.Empty
                    If Not value Is Nothing And value <> String.Empty Then
                        Dim choiceItems As String() = Nothing
                        ' An input in RPC form is split by the helper. Otherwise "Red;Blue" splits
                        ' on semicolons into "Red" and "Blue", and empty pieces are dropped.
                        If value.StartsWith(";#") And value.EndsWith(";#") Then
                            choiceItems = RpcText.SplitRpcMultiValueString(value)
                        Else
                            choiceItems = value.Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries)
                        End If
                        eval = value
                        value = ""
                        If Not (choiceItems Is Nothing) Then
                            For Each choice As String In choiceItems

                                If choice.IndexOf(";#", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPField", "GetCompiledValue", "The multi-choice field reserved character ';#' found in the value string. In general, it is not advisable to have this character in the value string", DisplayName, choice)
                                End If

                                If ContainsCaseInSensitive(Choices, choice, evalValue) Then
                                    ' Each accepted choice is added followed by ";#", so "Red" and
                                    ' "Blue" build "Red;#Blue;#".
                                    value = value & evalValue.Trim & ";#"
                                ElseIf IsPossibleValueEmpty Then
                                    value = value & choice.Trim() & ";#"
                                ElseIf AllowMultiChoiceValuesInSingleChoice Then
                                    value = value & choice.Trim() & ";#"
                                Else
                                    ' Rejected choices are collected one per line, each ending
                                    ' with a comma. Accepted ones are still written.
                                    If Not String.IsNullOrEmpty(choice) Then noneval = noneval & choice & "," & vbCrLf
                                End If
                            Next
                        End If

                        ' The message lists only the rejected choices; it does not stop the
                        ' accepted ones from being stored.
                        If Not String.IsNullOrEmpty(noneval) Then _
                            GetCompiledValue = "The following values could not be assigned for the choice field [" & FieldDisplayName & "] " & _
                            "since there are no matching values defined in the choice field definition:" & vbCrLf & noneval

                        If Not value Is Nothing And value <> String.Empty Then
                            ' SharePoint Behaviour: if only one item in the string it gets removed after deployment

                            If Not value.StartsWith(";#") Then value = ";#" & value
                            If Not value.EndsWith(";#") Then value = value & ";#"
                        End If

                        ' compiledValue is set only for non-empty input. Empty input leaves it
                        ' empty and sends an empty RPC value.
                        compiledValue = value
                    End If
                Case "Lookup"
                    rdtText = "I"c
                    ' A field whose display name is "path" returns at once, before the RPC text is
                    ' built, so both outputs stay empty.
                    If (String.Compare("path", DisplayName, True) = 0) Then
                        Return ""
                    ElseIf Not String.IsNullOrEmpty(value.TrimEnd) Then
                        Dim valueStirng As String = value, lkupVal As String() = Nothing
                        Try
                            ' Three input shapes are accepted: RPC form such as ";#North;#",
                            ' semicolon-separated text such as "North;South", and a single bare
                            ' value.
                            If (valueStirng.StartsWith(";#") AndAlso valueStirng.EndsWith(";#")) Then
                                lkupVal = RpcText.SplitRpcMultiValueString(valueStirng)
                            ElseIf (value.IndexOf(";") > 0) Then
                                lkupVal = value.Split(New String() {";"}, StringSplitOptions.RemoveEmptyEntries)
                            Else
                                lkupVal = New String() {valueStirng}
                            End If
                            If Not lkupVal Is Nothing AndAlso lkupVal.Length > 0 Then
                                ' Only the first element is resolved. Extra elements add a warning
                                ' but are otherwise ignored.
                                value = lkupVal(0)
                                If (lkupVal.Length > 1) Then GetCompiledValue = "[" & DisplayName & "] - The field value contains multiple values for a single Lookup data type." & vbCrLf
                            End If
                        Catch ex As Exception
                            ' On an exception compiledValue is cleared and the error logged, while
                            ' value keeps whatever it held, so resolution below still runs.
                            compiledValue = String.Empty
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPField", "GetCompiledValue", "Lookup", DisplayName, value, ex.Message)
                        End Try
                    End If
                    Dim lookupID As String
                    If Not String.IsNullOrEmpty(value.TrimEnd) Then
                        ' "-1" is a sentinel. If lookupID still holds it after the call, the
                        ' lookup found nothing.
                        lookupID = "-1" : value = value.TrimStart()
                        ' Messages from the resolver are appended after any multiple-value
                        ' warning, so both can appear together.
                        GetCompiledValue = GetCompiledValue & GetIDForColumnValue(value.TrimEnd(), lookupID)
                        If lookupID <> "-1" Then
                            value = lookupID
                        Else
                            ' A line break is added only when needed, so the not-found line starts
                            ' on a line of its own.
                            If GetCompiledValue <> String.Empty AndAlso Not GetCompiledValue.EndsWith(vbCrLf) Then GetCompiledValue = GetCompiledValue & vbCrLf
                            GetCompiledValue = GetCompiledValue & "[" & DisplayName & "] - Lookup ID not found " & StringFormat.Quotes(value) & vbCrLf
                            value = String.Empty
                        End If
                        ' "North" resolving to "12" sets compiledValue to "12". An input of "12"
                        ' that resolves to "12" leaves compiledValue empty, while the RPC text
                        ' still carries "12".
                        If inputValue <> value Then compiledValue = value
                    Else
                        ' An empty lookup input adds the not-found line only when empty-value
                        ' warnings are not suppressed.
                        If Not ParentList.SuppressWarningForEmptyValue Then _
                            GetCompiledValue = GetCompiledValue & "[" & DisplayName & "] - Lookup ID not found " & StringFormat.Quotes(value) & vbCrLf
                    End If

                Case "LookupMulti"
                    rdtText = "S"c
                    Dim vals As String = String.Empty, lookupVals As String() = Nothing
                    Dim lookupID As String

                    ' The same two input shapes as MultiChoice are split here, but each piece is
                    ' resolved to an ID instead of matched against choices.
                    If (value.StartsWith(";#") AndAlso value.EndsWith(";#")) Then
                        lookupVals = RpcText.SplitRpcMultiValueString(value)
                    Else
                        lookupVals = value.Split(New String() {";"}, StringSplitOptions.RemoveEmptyEntries)
                    End If

                    If Not lookupVals Is Nothing Then
                        For Each col As String In lookupVals
                            ' The sentinel is reset for each element, so a failed lookup cannot
                            ' reuse the previous element's ID.
                            lookupID = "-1"
                            If (col.TrimEnd() <> String.Empty) Then
                                col = col.TrimStart()
                                GetCompiledValue = GetCompiledValue & GetIDForColumnValue(col.TrimEnd(), lookupID)
                                ' A line break closes each resolver message before the next
                                ' element's text is appended.
                                If GetCompiledValue <> String.Empty AndAlso Not GetCompiledValue.EndsWith(vbCrLf) Then GetCompiledValue = GetCompiledValue & vbCrLf
                                If lookupID <> "-1" Then
                                    ' Each ID gets its own pair of separators, so IDs 12 and 15
                                    ' give ";#12;#;#15;#".
                                    vals = vals & ";#" & lookupID & ";#"
                                Else
                                    GetCompiledValue = GetCompiledValue & "Lookup ID not found " & StringFormat.Quotes(col) & vbCrLf
                                End If
                            Else
                                If Not ParentList.SuppressWarningForEmptyValue Then _
                                    GetCompiledValue = GetCompiledValue & "Lookup ID not found " & StringFormat.Quotes(col) & vbCrLf
                            End If
                        Next
                    End If
                    ' The display name is added once, in front of the whole collected message, not
                    ' once per element.
                    If (Not String.IsNullOrEmpty(GetCompiledValue)) Then GetCompiledValue = "[" & DisplayName & "] - " & GetCompiledValue
                    value = vals
                    If inputValue <> value Then compiledValue = value
                Case "User"
                    rdtText = "I"c
                    If Not String.IsNullOrEmpty(value.Trim()) Then
                        Dim userKeyVal As String = value, userKeyValues As String() = Nothing
                        Try
                            If userKeyVal.StartsWith(";#") AndAlso userKeyVal.EndsWith(";#") Then
                                userKeyValues = RpcText.SplitRpcMultiValueString(userKeyVal)
                            ElseIf value.IndexOf(";") > 0 Then
                                userKeyValues = value.Split(New String() {";"}, StringSplitOptions.RemoveEmptyEntries)
                            Else
                                userKeyValues = New String() {userKeyVal.Trim()}
                            End If
                            If Not userKeyValues Is Nothing AndAlso userKeyValues.Length > 0 Then
                                ' As with Lookup, only the first element is kept, trimmed, and
                                ' extra elements only add a warning.
                                value = userKeyValues(0).Trim()

                                If userKeyValues.Length > 1 Then GetCompiledValue = "[" & DisplayName & "] - The field value contains multiple values for a single User data type." & vbCrLf
                            End If
                        Catch ex As Exception
                            compiledValue = String.Empty
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPField", "GetCompiledValue", "User", DisplayName, value, ex.Message)
                        End Try
                    End If
                    If Not String.IsNullOrEmpty(value.Trim()) Then
                        Dim wsUserID As String = "-1", wsUserName As String = ""
                        ' GetUserMetadata fills the ID and name, and the value becomes "ID;#name",
                        ' for example "7;#name".
                        GetCompiledValue = GetCompiledValue & GetUserMetadata(value.Trim(), wsUserID, wsUserName)
                        If wsUserID <> "-1" Then
                            value = wsUserID & ";#" + wsUserName
                        Else
                            ' No text of its own is added for an unresolved user here, only a line
                            ' break after the resolver's message, and the value is cleared.
                            If GetCompiledValue <> String.Empty AndAlso Not GetCompiledValue.EndsWith(vbCrLf) Then GetCompiledValue = GetCompiledValue & vbCrLf
                            value = ""
                        End If
                    Else
                        ' This assignment replaces, rather than appends to, any message produced
                        ' earlier in the branch.
                        If Not ParentList.SuppressWarningForEmptyValue Then _
                            GetCompiledValue = "[" & DisplayName & "] - User or Group ID not found " & StringFormat.Quotes(value) & vbCrLf
                    End If
                    If inputValue <> value Then compiledValue = value
                Case "UserMulti"
                    rdtText = "S"c
                    Dim wsUserMVal As String = String.Empty, multiUsers As String() = Nothing
                    If value.StartsWith(";#") AndAlso value.EndsWith(";#") Then
                        multiUsers = RpcText.SplitRpcMultiValueString(value)
                    Else
                        multiUsers = value.Split(New String() {";"}, StringSplitOptions.RemoveEmptyEntries)
                    End If

                    If Not multiUsers Is Nothing Then
                        For Each wsUser As String In multiUsers
                            Dim wsUserID As String = "-1", wsUserName As String = ""

                            If (wsUser.Trim() <> String.Empty) Then
                                ' Each resolver message is appended and then closed with a line
                                ' break when it lacks one.
                                GetCompiledValue = GetCompiledValue + GetUserMetadata(wsUser.Trim(), wsUserID, wsUserName)
                                If (GetCompiledValue <> String.Empty AndAlso Not GetCompiledValue.EndsWith(vbCrLf)) Then GetCompiledValue = GetCompiledValue & vbCrLf
                                If wsUserID <> "-1" Then
                                    ' Entries are joined with ";#" but, unlike LookupMulti, not
                                    ' wrapped, so two users give "7;#a;#9;#b".
                                    If wsUserMVal = "" Then
                                        wsUserMVal = wsUserID & ";#" + wsUserName
                                    Else
                                        wsUserMVal = wsUserMVal & ";#" & wsUserID & ";#" & wsUserName
                                    End If
                                End If
                            Else
                                If Not ParentList.SuppressWarningForEmptyValue Then _
                                    GetCompiledValue = GetCompiledValue & "User or Group ID not found " & StringFormat.Quotes(wsUser) & vbCrLf
                            End If
                        Next
                    End If

                    If (Not String.IsNullOrEmpty(GetCompiledValue)) Then GetCompiledValue = "[" & DisplayName & "] - " & GetCompiledValue
                    value = wsUserMVal
                    If inputValue <> value Then compiledValue = value
                Case "Note"
                    rdtText = "S"c
                    ' The two-character sequence backslash-n, not a real newline, is replaced, so
                    ' "a\nb" becomes two lines.
                    value = value.Replace("\n", vbCrLf)
                    compiledValue = value
                Case "Link"
                    rdtText = "S"c
                    ' Whatever the helper returns becomes both the compiled value and the RPC
                    ' payload.
                    value = GetLinkFieldContent(value)
                    compiledValue = value
                Case "Image"
                    rdtText = "S"c
                    value = GetImageFieldContent(value)
                    compiledValue = value

                Case "URL"
                    rdtText = "S"c
                    ' Empty or all-space input clears everything and sets no message.
                    If String.IsNullOrEmpty(value.Trim()) Then
                        compiledValue = String.Empty
                        value = String.Empty
                        GetCompiledValue = ""
                    ElseIf value.StartsWith("http://", StringComparison.InvariantCultureIgnoreCase) Or value.StartsWith("https://", StringComparison.InvariantCultureIgnoreCase) Then
                        compiledValue = value
                    ElseIf String.Equals(value.Trim(), ",", StringComparison.InvariantCultureIgnoreCase) Then
                        compiledValue = String.Empty
                        value = String.Empty
                    Else
                        compiledValue = String.Empty
                        value = String.Empty
                        GetCompiledValue = "URL must begin with 'http:' or 'https:'"
                    End If
                Case "Text"
                    rdtText = "S"c
                    compiledValue = value

                    ' Text longer than 255 characters is cut to its first 255, and value is cut
                    ' too, so the RPC text matches.
                    If value.Length > 255 Then
                        Try
                            compiledValue = value.Substring(0, 255)
                            value = compiledValue
                        Catch ex As Exception
                            compiledValue = value
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPField", "GetCompiledValue", "Text", "Truncating exceeded characters", ex.Message)
                        End Try
                    End If

                Case "Geolocation"
                    rdtText = "S"c
                    Dim retValue As String = String.Empty, geoLocVals As String() = Nothing
                    ' The input is split on colons. "47.6:-122.3" gives a latitude of "47.6" and a
                    ' longitude of "-122.3".
                    geoLocVals = value.Split(New String() {":"}, StringSplitOptions.RemoveEmptyEntries)
                    If Not geoLocVals Is Nothing AndAlso geoLocVals.Length > 0 Then
                        If geoLocVals.Length = 2 Then
                            Dim geoLati As String = geoLocVals(0), geoLong As String = geoLocVals(1)
                            Dim geoLatiVal As Double = -1, geoLongVal As Double = -1
                            ' Both parts are parsed with the invariant culture. A failed
                            ' parse is reported through the same range warning.
                            Dim latiResult As Boolean = Double.TryParse(geoLati, NumberStyles.Float, CultureInfo.InvariantCulture, geoLatiVal), longResult As Boolean = Double.TryParse(geoLong, NumberStyles.Float, CultureInfo.InvariantCulture, geoLongVal)
                            ' Latitude is checked before longitude, so only the first failing part
                            ' is reported.
                            If Not latiResult OrElse geoLatiVal > 90 OrElse geoLatiVal < -90 Then
                                GetCompiledValue = "Latitude value must be between -90 and +90 for a Geolocation field."
                            ElseIf Not longResult OrElse geoLongVal > 180 OrElse geoLongVal < -180 Then
                                GetCompiledValue = "Longitude value must be between -180 and + 180 for a Geolocation field."
                            Else
                                ' Longitude comes first inside POINT, and the text is used as
                                ' typed, so the example becomes "POINT (-122.3 47.6)".
                                value = String.Format("{0} ({1} {2})", "POINT", geoLong, geoLati)
                            End If
                        ElseIf geoLocVals.Length = 1 Then
                            ' A single part is handed to the REST helper. Whatever value holds
                            ' after the call is what gets written, and any message is prefixed
                            ' with the place text.
                            GetCompiledValue = RequestManager.Rest.GetCoordinates(geoLocVals(0), ParentList, value)
                            If Not String.IsNullOrEmpty(GetCompiledValue) Then
                                GetCompiledValue = "[" & geoLocVals(0) & "] - " & GetCompiledValue
                            End If
                        Else
                            ' Three or more colon-separated parts are rejected, and the value is
                            ' cleared.
                            GetCompiledValue = "Geolocation value [" & value & "] must be a valid location name or co-ordinates" & vbCrLf
                            value = ""
                        End If
                    Else
                        ' An input that splits into no parts, such as an empty string, is written
                        ' as empty.
                        value = ""
                    End If
                    compiledValue = value

                Case "RelatedItems"
                    rdtText = "S"c

                    Dim sb As New StringBuilder, relatedVals As String() = Nothing
                    ' Each semicolon-separated piece is taken as one item URL.
                    relatedVals = value.Split(New String() {";"}, StringSplitOptions.RemoveEmptyEntries)

                    For Each relItem As String In relatedVals
                        Dim webId As String = String.Empty, listId As String = String.Empty, itemId As String = String.Empty
                        Dim itemWeb As SPWeb = Nothing, relItemObj As Object

                        ' The trimmed URL is resolved remotely, and rot reports whether it turned
                        ' out to be a file, a list item or something else.
                        relItemObj = RequestManager.Soap.GetRemoteObject(relItem.Trim, rot)
                        If (rot = RemoteObjectType.File) Then

                            Dim file As SPFile = CType(relItemObj, SPFile)
                            webId = file.ContainingList.ParentWeb.ID.ToString()
                            listId = file.ContainingList.ID.ToString()
                            itemId = file.ID
                            itemWeb = file.ContainingList.ParentWeb

                        ElseIf (rot = RemoteObjectType.ListItem) Then

                            Dim relatedItem As SPListItem = CType(relItemObj, SPListItem)
                            webId = relatedItem.ContainingList.ParentWeb.ID.ToString()
                            listId = relatedItem.ContainingList.ID.ToString()
                            itemId = relatedItem.ID
                            itemWeb = relatedItem.ContainingList.ParentWeb

                        Else

                            GetCompiledValue = GetCompiledValue & "[" & relItem & "] - Not a valid list item URL in the site collection." & vbCrLf

                        End If

                        If Not String.IsNullOrEmpty(webId) AndAlso itemWeb IsNot Nothing Then

                            ' validate if provided relatedItem URL belongs to the same site collection
                            Dim pwsUrl As String = GetApplicationUrl(itemWeb), fsUrl As String = GetApplicationUrl(ParentField.ParentWeb)
                            ' The item's web and this field's parent web must share the same
                            ' application URL, compared without regard to case.
                            If Not String.Equals(pwsUrl, fsUrl, StringComparison.InvariantCultureIgnoreCase) Then
                                GetCompiledValue = GetCompiledValue & "[" & relItem & "] - Related item must be a valid list item within the site collection." & vbCrLf
                            End If

                        End If

                        ' This checks the whole message so far, not just this item. After the
                        ' first failure, that item and every later one are left out.
                        If String.IsNullOrEmpty(GetCompiledValue) Then
                            ' Each item becomes a JSON object with a numeric ItemId and quoted
                            ' WebId and ListId, followed by a comma.
                            sb.Append("{""ItemId"":" + itemId + ",""WebId"":""" + webId + """,""ListId"":""" + listId + """}")
                            sb.Append(",")
                        End If
                    Next
                    ' The trailing comma is trimmed and the list wrapped in brackets, so no
                    ' accepted items gives "[]".
                    value = "[" + sb.ToString().Trim.TrimEnd(","c) + "]"
                    compiledValue = value
                Case Else

                    ' Any other field type passes through unchanged as a string value.
                    rdtText = "S"c
                    compiledValue = value

            End Select
            ' A branch that set compiledValue to Nothing still returns an empty string to the
            ' caller.
            If compiledValue Is Nothing Then compiledValue = String.Empty
            ' If value is Nothing, the RPC text keeps its initial empty value.
            If Not value Is Nothing Then
                If ParentWeb.RequestManager.VersionFamily < SPVersionFamily.SharePoint2013 Then
                    ' On older servers the RPC text is the type code, the R or W flag, a pipe and
                    ' then the value, for example "SW|Red".
                    compiledRpcText = String.Format("{0}{1}|{2}", rdtText, fldRW, value)
                Else
                    ' On 2013 and later the RPC text is the converted value alone, with no type or
                    ' access prefix.
                    compiledRpcText = value
                End If
            End If
        End Function

    End Class

End Namespace
