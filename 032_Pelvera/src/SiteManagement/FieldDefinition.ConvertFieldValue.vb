' Turns one raw text value for this field into the form the list stores, choosing a branch by the
' field's TypeName. Booleans and numbers are normalized and dates reformatted. Choices are matched
' against the field's lazily loaded _choices, and lookups and users are replaced by what
' LookupItemId and LookupUserGroup return. URLs, text, geolocations and linked items are checked
' and reshaped. Results leave through the ByRef outputs convertedValue and rpcValue, and the
' return value carries the gathered user-facing problems, empty when none arose; rpcValue is built
' after the Select from each branch's final value.
Imports System.Globalization
Imports System.Text
Imports App.SharePointSync
Imports SharePointDefinition
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.Text

Namespace SiteManagement
Partial Public Class FieldDefinition

    ''' <summary>
    ''' Both ByRef outputs are reset first, so a branch that never assigns convertedValue leaves it
    ''' empty rather than holding the caller's earlier text; dateOnly is read only by the end-date
    ''' path of date-time fields.
    ''' </summary>
    Public Function ConvertFieldValue(value As String, ByRef convertedValue As String, ByRef rpcValue As String, Optional dateOnly As Boolean = False) As String
        ' objectType is filled only by the URL lookup in the linked-items branch and read right
        ' after that call.
        Dim objectType As RemoteObjectType
        Dim accessFlag As Char
        Dim internalName As String = Name
        Dim message = String.Empty
        convertedValue = String.Empty
        rpcValue = String.Empty

        If Site.Connection.SharePointVersion < 2 Then
            If String.Compare(ResourceStrings.LegacyFieldName1(), internalName, True, CultureInfo.InvariantCulture) = 0 Then
                internalName = ResourceStrings.RpcFieldName1()
            ElseIf String.Compare(ResourceStrings.LegacyFieldName2(), internalName, True, CultureInfo.InvariantCulture) = 0 Then
                internalName = ResourceStrings.RpcFieldName2()
            ElseIf String.Compare(ResourceStrings.LegacyFieldName3(), internalName, True, CultureInfo.InvariantCulture) = 0 Then
                internalName = ResourceStrings.RpcFieldName3()
            ElseIf String.Compare(ResourceStrings.LegacyFieldName4(), internalName, True, CultureInfo.InvariantCulture) = 0 Then
                internalName = ResourceStrings.RpcFieldName4()
            ElseIf String.Compare(ResourceStrings.LegacyFieldName5(), internalName, True, CultureInfo.InvariantCulture) = 0 Then
                internalName = ResourceStrings.RpcFieldName5()
            End If
        End If
        internalName = RpcText.GetRpcInternalName(internalName)
        ' System fields get the flag R and all others W; the flag is used only when building the
        ' legacy rpcValue after the Select.
        accessFlag = CChar(IIf(IsSystemField, "R"c, "W"c))

        Dim typeFlag As Char

        ' Each Case compares TypeName with resource strings and the first match wins; unknown
        ' types fall to Case Else and pass through unchanged.
        Select Case TypeName
            Case ResourceStrings.BooleanFieldType()
                typeFlag = "B"c

                ' Input is lowered and trimmed before matching, so case and surrounding spaces do
                ' not affect it. Text matching neither list leaves convertedValue empty while
                ' value keeps the original text, which still reaches rpcValue.
                Select Case value.ToLower().Trim()
                    ' ZeroValue is accepted as a false spelling, and every false spelling is
                    ' normalized to FalseValue so the stored text is the same whichever one was
                    ' typed.
                    Case ResourceStrings.FalseText1(), ResourceStrings.FalseValue(), ResourceStrings.FalseText2(), ResourceStrings.ZeroValue()
                        value = ResourceStrings.FalseValue()
                        convertedValue = value

                    Case ResourceStrings.TrueText1(), ResourceStrings.TrueValue(), ResourceStrings.TrueText2()
                        value = ResourceStrings.TrueValue()
                        convertedValue = value

                End Select

            ' The invariant culture is tried first without group separators, so "1,5" is not read
            ' as 15 there. Text the invariant culture rejects, such as "1.234,5", falls through to
            ' the list culture, which for a German locale gives 1234.5, and then to the invariant
            ' culture with group separators.
            Case ResourceStrings.NumberFieldType(), ResourceStrings.CurrencyFieldType(), ResourceStrings.IntegerFieldType()
                typeFlag = "I"c
                Dim x As Double = 0.0

                ' We do allow empty text
                If String.IsNullOrEmpty(value) Then
                    ' Null or empty input leaves the Select here with no message and
                    ' convertedValue still empty.
                    Exit Select
                End If

                ' Remove the % Symbol, if any
                value = value.Trim().TrimEnd("%"c)

                ' First, try with Invariant Culture
                If Double.TryParse(value, NumberStyles.Any And Not NumberStyles.AllowThousands, CultureInfo.InvariantCulture, x) Then
                    ' The trailing percent sign was trimmed before parsing, so "15%" arrives as 15
                    ' and is stored as 15, not 0.15, unless the dependent-lookup division below
                    ' applies.
                    If IsDependentLookup Then
                        ' Dependent lookups are divided by 100, so "50" is stored as 0.5.
                        x /= 100
                    End If
                    ' The invariant culture always writes a period as decimal mark, so 2.5 becomes
                    ' "2.5" whatever the machine's locale.
                    value = x.ToString(CultureInfo.InvariantCulture)
                    convertedValue = value

                    ' Now, try with the list's culture format
                Else
                    ' The False argument turns off user overrides, so parsing follows the standard
                    ' separators of the list's LocaleId culture.
                    Dim culture = New CultureInfo(ListContext.LocaleId, False)
                    ' OrElse tries the invariant culture with group separators only after the list
                    ' culture fails, so "1,500" reads as 1.5 on a list whose culture uses a
                    ' decimal comma and as 1500 on an English list.
                    If Double.TryParse(value, NumberStyles.Any, culture.NumberFormat, x) OrElse Double.TryParse(value, NumberStyles.Any, CultureInfo.InvariantCulture, x) Then
                        ' The list-culture result is written as invariant text too, e.g. 1234.5
                        ' as "1234.5" for a German locale.
                        If IsDependentLookup Then x /= 100
                        value = x.ToString(CultureInfo.InvariantCulture)
                        convertedValue = value
                    Else
                        ' The rejected text is kept so the message can quote it after value is
                        ' cleared.
                        Dim s = value
                        ' Invalid Number. Report it and leave the value empty
                        value = String.Empty
                        convertedValue = ""
                        ' The message names the column through DisplayName2 and ends with the
                        ' rejected text; value is emptied, so rpcValue is built from empty text.
                        message = ResourceStrings.OpenBracket() & DisplayName2 & ResourceStrings.InvalidNumberMessage() & s & ResourceStrings.MessageEnd()
                    End If
                End If

            Case ResourceStrings.DateFieldType()

                ' Plain date fields get the D flag and, unlike date-time fields, no UTC
                ' conversion; empty text is also passed through without any missing-date message.
                typeFlag = "D"c
                'For validating the value in client side we don't convert to the SharePoint date format here
                convertedValue = value

            Case ResourceStrings.DateTimeFieldType1(), ResourceStrings.DateTimeFieldType2(), ResourceStrings.DateTimeFieldType3()

                ' Date-time fields use the T flag; their value is reformatted here, not left for
                ' the caller.
                typeFlag = "T"c

                ' Non-empty text is parsed and reformatted; empty text is emptied and is reported
                ' only when ListContext.IsEnabled is false.
                If Not String.IsNullOrEmpty(value) Then

                    ' SourceWebUrl and SourceListTitle are used here as the date and time format
                    ' strings; a blank date format means free-form DateTime.Parse under the
                    ' current culture.
                    Dim dateFormat = ListContext.SourceWebUrl
                    Dim timeFormat = ListContext.SourceListTitle

                    Try

                        Dim parsedDate As DateTime
                        ' With a blank date format the reformatting below is skipped, so on newer
                        ' connections value keeps the input text after a successful parse; a parse
                        ' failure is still caught and reported.
                        If dateFormat.Trim() = "" Then
                            parsedDate = DateTime.Parse(value)

                        Else
                            ' End-date fields may be parsed as a date alone when the time format
                            ' is blank or the caller passes dateOnly; all other date-time fields
                            ' must match date, separator and time together.
                            If String.Equals(StaticName, ResourceStrings.EndDateFieldName(), StringComparison.InvariantCultureIgnoreCase) Then
                                'special handling for ending date
                                If timeFormat.Trim() = "" OrElse dateOnly Then
                                    parsedDate = DateTime.ParseExact(value, dateFormat.Trim(), CultureInfo.InvariantCulture)
                                Else
                                    parsedDate = DateTime.ParseExact(value, dateFormat.Trim() & ResourceStrings.DateTimeSeparator() & timeFormat.Trim(), CultureInfo.InvariantCulture)
                                End If
                                ' The end date is shifted by TimeZoneOffset plus 60 minutes: an
                                ' offset of 0 moves it one hour later, and an offset of -120 moves
                                ' it one hour earlier.
                                parsedDate = parsedDate.AddMinutes(CDbl(OwnerList.TimeZoneOffset + 60))
                            Else
                                ' ParseExact throws on any mismatch with the joined format, and
                                ' the Catch below turns that into an invalid-date message.
                                parsedDate = DateTime.ParseExact(value, dateFormat.Trim() & ResourceStrings.DateTimeSeparator() & timeFormat.Trim(), CultureInfo.InvariantCulture)
                            End If

                            ' Only lists whose DateTimeKind is Local are converted to UTC; for
                            ' other kinds the parsed clock time is formatted as is.
                            If OwnerList.DateTimeKind = System.DateTimeKind.Local Then
                                parsedDate = parsedDate.ToUniversalTime()
                            End If
                            ' Lists with BaseType 1 use FormatRomDate; every other base type gets
                            ' UtcDateTimeFormat followed by UtcSuffix.
                            If ListContext.BaseType = 1 Then
                                value = SharePointConnection.FormatRomDate(parsedDate)
                            Else
                                value = parsedDate.ToString(ResourceStrings.UtcDateTimeFormat()) & ResourceStrings.UtcSuffix()
                            End If
                        End If
                        ' On connections below version 2 the UTC conversion and formatting run
                        ' here as well, which is how a DateTime.Parse result from a blank date
                        ' format reaches the server format on those connections.
                        If Site.Connection.SharePointVersion < 2 Then

                            If OwnerList.DateTimeKind = System.DateTimeKind.Local Then
                                parsedDate = parsedDate.ToUniversalTime()
                            End If

                            If ListContext.BaseType = 1 Then
                                value = SharePointConnection.FormatRomDate(parsedDate)
                            Else
                                value = parsedDate.ToString(ResourceStrings.UtcDateTimeFormat()) & ResourceStrings.UtcSuffix()
                            End If
                        End If
                    Catch ex As Exception
                        ' The message joins the column name, the parser's exception text and the
                        ' quoted input; value is then emptied, so convertedValue below is empty
                        ' too.
                        message = ResourceStrings.OpenBracket() & DisplayName2 & ResourceStrings.InvalidDateMessage() & ex.Message & ResourceStrings.DateTimeSeparator() & StringFormat.Quotes(value)
                        value = String.Empty
                    End Try
                Else
                    value = String.Empty
                    ' A missing date is reported only when ListContext.IsEnabled is false;
                    ' otherwise the empty value is accepted without a message.
                    If Not ListContext.IsEnabled Then
                        message = ResourceStrings.OpenBracket() & DisplayName2 & ResourceStrings.MissingDateMessage()
                    End If
                End If

                ' convertedValue takes the final value of whichever path ran: the formatted date,
                ' the unchanged input, or empty after an error.
                convertedValue = value

            Case ResourceStrings.ChoiceFieldType1(), ResourceStrings.ChoiceFieldType2()

                typeFlag = "S"c

                If Not String.IsNullOrEmpty(value) Then
                    Dim originalValue = value

                    ' The raw choice text is logged before any change, and the outcome is logged
                    ' again after matching, giving before-and-after entries for each call.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.LogSource(), ResourceStrings.LogChoiceValue(), value)

                    ' value is cleared before splitting so that delimited text holding zero
                    ' entries or several entries ends up empty instead of keeping the raw text.
                    value = String.Empty

                    Try

                        ' Text wrapped in MultiValueDelimiter on both ends is read as a
                        ' multi-value string; this single-choice field takes it only when it holds
                        ' exactly one entry, otherwise it reports a message.
                        If originalValue.StartsWith(ResourceStrings.MultiValueDelimiter()) And originalValue.EndsWith(ResourceStrings.MultiValueDelimiter()) Then
                            Dim values = RpcText.SplitRpcMultiValueString(originalValue)
                            If values IsNot Nothing And values.Length > 0 Then
                                If values.Length = 1 Then
                                    value = values(0).Trim()
                                Else
                                    message = ResourceStrings.MultipleChoicesMessage() & SourceUrl2 & ResourceStrings.MessageEnd()
                                End If
                            End If
                        Else
                            value = originalValue.Trim()
                        End If

                    Catch ex As Exception
                        ' If splitting throws, the untrimmed original text is restored and still
                        ' goes through matching below.
                        value = originalValue

                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.LogSource(), ResourceStrings.LogChoiceSplitError(), ex.Message)
                    End Try

                    ' A whitespace-only result skips matching, leaving convertedValue empty; when
                    ' the multiple-choices message was set, it is still returned.
                    If value.Trim() <> String.Empty Then
                        Dim matchedValue = String.Empty

                        ' A delimiter left inside the chosen value is only logged; matching still
                        ' runs on the whole text.
                        If value.IndexOf(ResourceStrings.MultiValueDelimiter(), StringComparison.InvariantCultureIgnoreCase) >= 0 Then
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.LogSource(), ResourceStrings.LogChoiceDelimiterFound(), DisplayName2, value)
                        End If

                        ' Choices are loaded from SchemaElement when first needed and kept in
                        ' _choices for later calls on this field.
                        If _choices Is Nothing OrElse _choices.Count = 0 Then
                            LoadChoices(SchemaElement)
                        End If

                        ' TryFindInCollection supplies the stored spelling of the matched choice,
                        ' which replaces the input in both outputs.
                        If TryFindInCollection(_choices, value, matchedValue) Then
                            convertedValue = matchedValue
                            value = matchedValue
                        ElseIf IsCalculated2 Then
                            convertedValue = value
                        ElseIf Versioned Then
                            convertedValue = value
                        Else
                            message = ResourceStrings.InvalidChoiceMessage1() & value & ResourceStrings.InvalidChoiceMessage2() & SourceUrl2 & ResourceStrings.InvalidChoiceMessage3()
                            value = ""
                        End If

                    End If
                Else
                    ' Null or empty input clears both outputs without a message.
                    value = ""
                    convertedValue = ""
                End If

                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.LogSource(), ResourceStrings.LogChoiceResult(), value, convertedValue)

            Case ResourceStrings.MultiChoiceFieldType()

                typeFlag = "S"c

                Dim originalValue = String.Empty
                Dim invalidValues = String.Empty
                Dim matchedValue = String.Empty

                ' Visual Basic treats Nothing as equal to String.Empty, so null and empty input
                ' both skip conversion and clear the outputs in the Else branch.
                If Not (value Is Nothing) And Not (value = String.Empty) Then

                    Dim values As String() = Nothing

                    ' Delimited input has its delimiters replaced with DelimiterReplacement before
                    ' SplitRpcMultiValueString; other input is split on semicolons with empty
                    ' parts dropped, so "A;;B" gives A and B.
                    If value.StartsWith(ResourceStrings.MultiValueDelimiter()) And value.EndsWith(ResourceStrings.MultiValueDelimiter()) Then
                        value = value.Replace(ResourceStrings.MultiValueDelimiter(), ResourceStrings.DelimiterReplacement())
                        values = RpcText.SplitRpcMultiValueString(value)
                    Else
                        values = value.Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries)
                    End If

                    ' originalValue keeps the prepared text, and value is rebuilt from the
                    ' accepted choices only.
                    originalValue = value
                    value = ""

                    If values IsNot Nothing Then

                        ' Each accepted choice is appended followed by a delimiter, so with
                        ' delimiter D the choices A and B build "AD" and then "ADBD".
                        For Each choice As String In values

                            If choice.IndexOf(ResourceStrings.MultiValueDelimiter(), StringComparison.InvariantCultureIgnoreCase) >= 0 Then
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.LogSource(), ResourceStrings.LogMultiChoiceDelimiterFound(), DisplayName2, choice)
                            End If

                            ' The check means choices are loaded at the first part and not again
                            ' once _choices has entries.
                            If _choices Is Nothing OrElse _choices.Count = 0 Then
                                LoadChoices(SchemaElement)
                            End If

                            ' Matched choices use the stored spelling, trimmed; calculated or
                            ' versioned fields keep unmatched text; other unmatched non-empty
                            ' parts go to invalidValues, each followed by InvalidValueSeparator.
                            If TryFindInCollection(_choices, choice, matchedValue) Then
                                value &= matchedValue.Trim() & ResourceStrings.MultiValueDelimiter()
                            ElseIf IsCalculated2 Then
                                value &= choice.Trim() & ResourceStrings.MultiValueDelimiter()
                            ElseIf Versioned Then
                                value &= choice.Trim() & ResourceStrings.MultiValueDelimiter()
                            ElseIf Not String.IsNullOrEmpty(choice) Then
                                invalidValues &= choice & ResourceStrings.InvalidValueSeparator()
                            End If

                        Next

                    End If

                    ' One message lists every rejected part while accepted parts are still kept in
                    ' value, so mixed input is partly applied.
                    If Not String.IsNullOrEmpty(invalidValues) Then
                        message = ResourceStrings.InvalidChoicesMessage1() & SourceUrl2 & ResourceStrings.InvalidChoicesMessage2() & invalidValues
                    End If

                    ' Wrapping completes the stored form, so "ADBD" gains a leading D and becomes
                    ' "DADBD"; if no part was accepted, value stays empty and is not wrapped.
                    If Not (value Is Nothing) And Not (value = String.Empty) Then
                        ' Make sure that the value starts with the delimiter
                        If Not value.StartsWith(ResourceStrings.MultiValueDelimiter()) Then
                            value = ResourceStrings.MultiValueDelimiter() & value
                        End If

                        ' and ends with it
                        If Not value.EndsWith(ResourceStrings.MultiValueDelimiter()) Then
                            value = value & ResourceStrings.MultiValueDelimiter()
                        End If
                    End If

                    convertedValue = value
                Else
                    value = ""
                    convertedValue = ""
                End If

            Case ResourceStrings.LookupFieldType()

                typeFlag = "I"c

                ' A column whose display name equals UnresolvedLookupColumn returns at once,
                ' before rpcValue is built, so the caller gets two empty outputs and no message.
                If String.Compare(ResourceStrings.UnresolvedLookupColumn(), DisplayName2, True) = 0 Then
                    Return ""
                End If

                If Not String.IsNullOrEmpty(value.TrimEnd()) Then
                    Dim originalValue = value
                    Dim values As String() = Nothing

                    Try
                        ' Delimited text is split as a multi-value string; otherwise
                        ' ValueSeparator splits it only when found after position 0, so text
                        ' starting with the separator stays one value.
                        If originalValue.StartsWith(ResourceStrings.MultiValueDelimiter()) AndAlso originalValue.EndsWith(ResourceStrings.MultiValueDelimiter()) Then
                            values = RpcText.SplitRpcMultiValueString(originalValue)
                        ElseIf value.IndexOf(ResourceStrings.ValueSeparator()) > 0 Then
                            values = value.Split(New String() {ResourceStrings.ValueSeparator()}, StringSplitOptions.RemoveEmptyEntries)
                        Else
                            values = New String() {originalValue}
                        End If

                        ' Only the first value is kept; a message notes that extra values were
                        ' dropped, and resolution continues with that first value.
                        If (Not values Is Nothing AndAlso values.Length > 0) Then
                            value = values(0)
                            If values.Length > 1 Then
                                message = ResourceStrings.OpenBracket() & DisplayName2 & ResourceStrings.SingleLookupMessage() 'only the first value is supported
                            End If
                        End If

                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.LogSource(), ResourceStrings.LogLookupValue(), value, originalValue)

                    Catch ex As Exception
                        ' After a split failure value keeps whatever it held and is still resolved
                        ' below; the error is only logged.
                        convertedValue = String.Empty
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.LogSource(), ResourceStrings.LookupFieldType(), DisplayName2, value, ex.Message)
                    End Try

                End If

                ' Resolution runs on the trimmed text; LookupItemId returns message text to append
                ' and fills hiddenValue, which stays ZeroValue when nothing matched.
                If Not String.IsNullOrEmpty(value.TrimEnd()) Then
                    Dim hiddenValue = ResourceStrings.ZeroValue()
                    value = value.TrimStart()
                    message &= LookupItemId(value.TrimEnd(), hiddenValue)

                    ' A found item replaces the text with hiddenValue; a miss adds a not-found
                    ' message on its own line and empties the value.
                    If (hiddenValue <> ResourceStrings.ZeroValue()) Then
                        value = hiddenValue
                    Else
                        ' A line end is added first so the not-found message does not run into
                        ' text LookupItemId returned.
                        If message <> String.Empty AndAlso Not message.EndsWith(ResourceStrings.LineEnd()) Then
                            message &= ResourceStrings.LineEnd()
                        End If

                        message = message & ResourceStrings.OpenBracket() & DisplayName2 & ResourceStrings.LookupNotFoundMessage() & StringFormat.Quotes(value) & ResourceStrings.LineEnd()
                        value = String.Empty
                    End If
                    convertedValue = value

                ElseIf Not ListContext.IsEnabled Then
                    ' Blank input is reported as not found only when ListContext.IsEnabled is
                    ' false; convertedValue then stays empty from the start of the method.
                    message = message & ResourceStrings.OpenBracket() & DisplayName2 & ResourceStrings.LookupNotFoundMessage() & StringFormat.Quotes(value) & ResourceStrings.LineEnd()
                End If

            Case ResourceStrings.MultiLookupFieldType()

                ' Multi-value lookups use the S flag because their stored form is delimited text,
                ' not a single number.
                typeFlag = "S"c

                Dim lookupIds = String.Empty
                Dim Multiphonenumber As String()
                Multiphonenumber = Nothing
                ' Delimited input is split as a multi-value string; other input is split on
                ' ValueSeparator with empty parts dropped, so each part is looked up separately.
                If value.StartsWith(ResourceStrings.MultiValueDelimiter()) AndAlso value.EndsWith(ResourceStrings.MultiValueDelimiter()) Then
                    Multiphonenumber = RpcText.SplitRpcMultiValueString(value)
                Else
                    Multiphonenumber = value.Split(New String() {ResourceStrings.ValueSeparator()}, StringSplitOptions.RemoveEmptyEntries)
                End If

                If Not Multiphonenumber Is Nothing Then
                    For Each lookupValue As String In Multiphonenumber
                        Dim hiddenValue = ResourceStrings.ZeroValue()
                        ' Whitespace-only parts are skipped and reported only when
                        ' ListContext.IsEnabled is false.
                        If lookupValue.TrimEnd() <> String.Empty Then
                            lookupValue = lookupValue.TrimStart()
                            message &= LookupItemId(lookupValue.TrimEnd(), hiddenValue)
                            ' Each returned message is closed with a line end so the next message
                            ' starts on a new line.
                            If message <> String.Empty AndAlso Not message.EndsWith(ResourceStrings.LineEnd()) Then
                                message &= ResourceStrings.LineEnd()
                            End If

                            If hiddenValue <> ResourceStrings.ZeroValue() Then
                                ' Every resolved id is wrapped in its own pair of delimiters, so
                                ' with delimiter D the ids 4 and 7 give "D4DD7D".
                                lookupIds &= ResourceStrings.MultiValueDelimiter() & hiddenValue & ResourceStrings.MultiValueDelimiter()
                            Else
                                message &= ResourceStrings.MultiLookupNotFoundMessage() & StringFormat.Quotes(lookupValue) & ResourceStrings.LineEnd()
                            End If
                        ElseIf Not ListContext.IsEnabled Then
                            message &= ResourceStrings.MultiLookupNotFoundMessage() & StringFormat.Quotes(lookupValue) & ResourceStrings.LineEnd()
                        End If
                    Next
                End If
                ' The column prefix is added once, in front of all per-value messages gathered in
                ' the loop.
                If Not String.IsNullOrEmpty(message) Then message = ResourceStrings.OpenBracket() & DisplayName2 & ResourceStrings.ColumnMessageSeparator() & message
                ' Only resolved ids are kept; unresolved parts are left out of the stored value
                ' and appear only in the message.
                value = lookupIds
                convertedValue = value

            Case ResourceStrings.UserFieldType()

                typeFlag = "I"c
                If Not String.IsNullOrEmpty(value.Trim()) Then
                    Dim originalValue = value
                    Dim users As String() = Nothing
                    Try
                        If originalValue.StartsWith(ResourceStrings.MultiValueDelimiter()) AndAlso originalValue.EndsWith(ResourceStrings.MultiValueDelimiter()) Then
                            users = RpcText.SplitRpcMultiValueString(originalValue)
                        ElseIf value.IndexOf(ResourceStrings.ValueSeparator()) > 0 Then
                            users = value.Split(New String() {ResourceStrings.ValueSeparator()}, StringSplitOptions.RemoveEmptyEntries)
                        Else
                            ' Single text is trimmed here; as with lookups, only the first user is
                            ' resolved and extra users add a message.
                            users = New String() {originalValue.Trim()}
                        End If

                        If (Not users Is Nothing AndAlso users.Length > 0) Then
                            value = users(0).Trim()
                            If users.Length > 1 Then
                                message = ResourceStrings.OpenBracket() & DisplayName2 & ResourceStrings.SingleUserMessage() 'only the first user is supported
                            End If
                        End If

                    Catch ex As Exception
                        convertedValue = String.Empty
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.LogSource(), ResourceStrings.UserFieldType(), DisplayName2, value, ex.Message)
                    End Try

                End If

                If Not String.IsNullOrEmpty(value.Trim()) Then
                    Dim hiddenValue = ResourceStrings.ZeroValue()
                    Dim userName = ""
                    ' LookupUserGroup returns message text to append and fills hiddenValue and
                    ' userName; hiddenValue left at ZeroValue means no user or group was found.
                    message &= LookupUserGroup(value.Trim(), hiddenValue, userName)
                    If (hiddenValue <> ResourceStrings.ZeroValue()) Then
                        ' The stored form is the id, a delimiter and the name, for example "12",
                        ' then D, then the resolved name.
                        value = hiddenValue & ResourceStrings.MultiValueDelimiter() & userName
                    Else
                        If message <> String.Empty AndAlso Not message.EndsWith(ResourceStrings.LineEnd()) Then
                            message &= ResourceStrings.LineEnd()
                        End If
                        ' An unresolved user empties value without a not-found message of its own;
                        ' only text LookupUserGroup returned reports it.
                        value = ""
                    End If

                ElseIf Not ListContext.IsEnabled Then

                    ' Blank input is logged and reported only when ListContext.IsEnabled is false.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.LogUserSource(), ResourceStrings.UserFieldType(), DisplayName2, value)
                    message = ResourceStrings.OpenBracket() & DisplayName2 & ResourceStrings.MissingUserMessage() & StringFormat.Quotes(value) & ResourceStrings.LineEnd()
                End If
                convertedValue = value

            Case ResourceStrings.MultiUserFieldType()
                typeFlag = "S"c
                Dim userValues = String.Empty
                Dim Multifaxnumbers As String()
                Multifaxnumbers = Nothing
                ' Splitting follows the multi-lookup branch: delimited text as a multi-value
                ' string, otherwise on ValueSeparator with empty parts dropped.
                If value.StartsWith(ResourceStrings.MultiValueDelimiter()) AndAlso value.EndsWith(ResourceStrings.MultiValueDelimiter()) Then
                    Multifaxnumbers = RpcText.SplitRpcMultiValueString(value)
                Else
                    Multifaxnumbers = value.Split(New String() {ResourceStrings.ValueSeparator()}, StringSplitOptions.RemoveEmptyEntries)
                End If

                If Not Multifaxnumbers Is Nothing Then
                    For Each user As String In Multifaxnumbers
                        Dim hiddenValue = ResourceStrings.ZeroValue()
                        Dim userName As String = ""
                        If user.Trim() <> String.Empty Then
                            message &= LookupUserGroup(user.Trim(), hiddenValue, userName)

                            If message <> String.Empty AndAlso Not message.EndsWith(ResourceStrings.LineEnd()) Then
                                message &= ResourceStrings.LineEnd()
                            End If

                            ' The first pair is written as id, D, name and each later one adds D,
                            ' id, D, name, so two users give id1 D name1 D id2 D name2 with no
                            ' outer delimiters.
                            If hiddenValue <> ResourceStrings.ZeroValue() Then
                                If userValues = "" Then
                                    userValues = hiddenValue & ResourceStrings.MultiValueDelimiter() & userName
                                Else
                                    userValues = userValues & ResourceStrings.MultiValueDelimiter() & hiddenValue & ResourceStrings.MultiValueDelimiter() & userName
                                End If
                            End If
                        ElseIf Not ListContext.IsEnabled Then
                            ' Only whitespace-only entries get this message; unresolved names rely
                            ' on the text LookupUserGroup returned.
                            message &= ResourceStrings.MultiUserNotFoundMessage() & StringFormat.Quotes(user) & ResourceStrings.LineEnd()
                        End If
                    Next
                End If

                If Not String.IsNullOrEmpty(message) Then
                    message = ResourceStrings.OpenBracket() & DisplayName2 & ResourceStrings.ColumnMessageSeparator() & message
                End If

                ' Unresolved users are left out, so when none resolves the stored value is empty.
                value = userValues
                convertedValue = value
            Case ResourceStrings.NoteFieldType()
                typeFlag = "S"c
                ' Each LineEndToken becomes a real line end; the text is otherwise stored
                ' unchanged.
                value = value.Replace(ResourceStrings.LineEndToken(), ResourceStrings.LineEnd())
                convertedValue = value
            Case ResourceStrings.DelimitedFieldType()
                typeFlag = "S"c
                ' WrapInDelimiters produces the stored form, and both outputs take its result.
                value = WrapInDelimiters(value)
                convertedValue = value
            Case ResourceStrings.QuotedFieldType()
                typeFlag = "S"c
                ' WrapQuotedValue produces the stored form, and both outputs take its result.
                value = WrapQuotedValue(value)
                convertedValue = value
            Case ResourceStrings.UrlFieldType()
                typeFlag = "S"c

                ' Blank text clears both outputs and any message.
                If String.IsNullOrEmpty(value.Trim()) Then
                    convertedValue = String.Empty
                    value = String.Empty
                    message = ""
                ElseIf value.StartsWith(ResourceStrings.UrlScheme1(), StringComparison.InvariantCultureIgnoreCase) Or
                    value.StartsWith(ResourceStrings.UrlScheme2(), StringComparison.InvariantCultureIgnoreCase) Or
                    value.StartsWith(ResourceStrings.UrlScheme3(), StringComparison.InvariantCultureIgnoreCase) Or
                    value.StartsWith(ResourceStrings.UrlScheme4(), StringComparison.InvariantCultureIgnoreCase) Or
                    value.StartsWith(ResourceStrings.UrlScheme5(), StringComparison.InvariantCultureIgnoreCase) Or
                    value.StartsWith(ResourceStrings.UrlScheme6(), StringComparison.InvariantCultureIgnoreCase) Or
                    value.StartsWith(ResourceStrings.UrlScheme7(), StringComparison.InvariantCultureIgnoreCase) Or
                    value.StartsWith(ResourceStrings.UrlScheme8(), StringComparison.InvariantCultureIgnoreCase) Or
                    value.StartsWith(ResourceStrings.UrlScheme9(), StringComparison.InvariantCultureIgnoreCase) Or
                    value.StartsWith(ResourceStrings.UrlScheme10(), StringComparison.InvariantCultureIgnoreCase) Or
                    value.StartsWith(ResourceStrings.UrlScheme11(), StringComparison.InvariantCultureIgnoreCase) Or
                    value.StartsWith(ResourceStrings.UrlScheme12(), StringComparison.InvariantCultureIgnoreCase) Then
                    ' Text starting with any of the twelve scheme prefixes, compared
                    ' case-insensitively, is kept exactly as given.
                    convertedValue = value
                ElseIf String.Equals(value.Trim(), ResourceStrings.Comma(), StringComparison.InvariantCultureIgnoreCase) Then
                    ' A lone comma counts as an empty value and raises no message.
                    convertedValue = String.Empty
                    value = String.Empty
                Else
                    ' Any other text is rejected: both outputs become empty and InvalidUrlMessage
                    ' is returned.
                    convertedValue = String.Empty
                    value = String.Empty
                    message = ResourceStrings.InvalidUrlMessage()
                End If
            Case ResourceStrings.TextFieldType()
                typeFlag = "S"c

                convertedValue = value
                ' Text longer than 255 characters is cut to its first 255, so a 300-character
                ' value loses its last 45; both outputs take the cut text.
                If value.Length > 255 Then
                    Try
                        convertedValue = value.Substring(0, 255)
                        value = convertedValue
                    Catch ex As Exception
                        convertedValue = value
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.LogSource(), ResourceStrings.TextFieldType(), ResourceStrings.LogTruncateMessage(), ex.Message)
                    End Try
                End If

            Case ResourceStrings.GeolocationFieldType()
                typeFlag = "S"c
                Dim geolocationValue = String.Empty
                Dim coordinates() As String = Nothing

                ' Splitting on CoordinateSeparator drops empty parts, and the number left picks
                ' the case: two numbers, one text to resolve, or an error.
                coordinates = value.Split(New String() {ResourceStrings.CoordinateSeparator()}, StringSplitOptions.RemoveEmptyEntries)

                If coordinates IsNot Nothing AndAlso coordinates.Length > 0 Then
                    If coordinates.Length = 2 Then
                        Dim latitudeText = coordinates(0)
                        Dim longitudeText = coordinates(1)
                        Dim latitude As Double = -1
                        Dim longitude As Double = -1
                        ' Both parts are parsed with the invariant culture.
                        Dim isLatitude = Double.TryParse(latitudeText, NumberStyles.Float, CultureInfo.InvariantCulture, latitude)
                        Dim isLongitude = Double.TryParse(longitudeText, NumberStyles.Float, CultureInfo.InvariantCulture, longitude)

                        ' Latitude must lie within -90 to 90 and longitude within -180 to 180,
                        ' inclusive; a failure sets a message while value keeps the raw text.
                        If Not isLatitude OrElse latitude > 90 OrElse latitude < -90 Then
                            message = ResourceStrings.InvalidLatitudeMessage()
                        ElseIf Not isLongitude OrElse longitude > 180 OrElse longitude < -180 Then
                            message = ResourceStrings.InvalidLongitudeMessage()
                        Else
                            ' The point is written longitude first, then latitude, from the
                            ' original text rather than the parsed numbers, so "47.50" stays
                            ' "47.50" in the output.
                            value = String.Format(ResourceStrings.PointFormat(), ResourceStrings.PointKeyword(), longitudeText, latitudeText)
                        End If
                    ElseIf coordinates.Length = 1 Then
                        ' A single part goes to ResolveGeolocation with the list context; any text
                        ' it returns is treated as an error and prefixed with that part.
                        message = Connection.ScopeCollector.ResolveGeolocation(coordinates(0), ListContext, value)

                        If Not String.IsNullOrEmpty(message) Then
                            message = ResourceStrings.OpenBracket() & coordinates(0) & ResourceStrings.ColumnMessageSeparator() & message
                        End If
                    Else
                        ' Three or more parts are rejected with a message quoting the input, and
                        ' value is emptied.
                        message = ResourceStrings.InvalidGeolocationMessage1() & value & ResourceStrings.InvalidGeolocationMessage2()
                        value = ""
                    End If
                Else
                    ' Empty input, or input made only of separators, yields an empty value with no
                    ' message.
                    value = ""
                End If
                convertedValue = value
            Case ResourceStrings.LinkedItemsFieldType()
                typeFlag = "S"c
                Dim linkedItems As New StringBuilder()
                Dim linkedMessages As New StringBuilder()
                Dim entries As String() = Nothing
                ' Outer square brackets are trimmed before the entries are split with
                ' LinkedItemsSplitPattern.
                value = value.Trim().TrimEnd("]"c).TrimStart("["c)
                entries = System.Text.RegularExpressions.Regex.Split(value, ResourceStrings.LinkedItemsSplitPattern())

                For Each entry As String In entries
                    If String.IsNullOrEmpty(entry) Then Continue For

                    ' message is cleared for each entry because the check before appending uses it
                    ' to decide whether this entry is kept. After the loop it holds the problems
                    ' of all entries.
                    message = String.Empty
                    ' Each entry loses its braces and is split on commas into key-value
                    ' properties.
                    Dim entryText = entry.Trim().TrimEnd("}"c).TrimStart("{"c)
                    Dim webId = String.Empty
                    Dim listId = String.Empty
                    Dim itemId = String.Empty

                    Dim web As SharePointWeb = Nothing
                    Dim list As ListDefinition = Nothing
                    Dim item As ItemNode = Nothing

                    Dim targetWeb As SharePointWeb = Nothing
                    Dim targetList As ListDefinition = Nothing
                    Dim targetItem As ItemNode = Nothing

                    Dim EntityObject As String() = entryText.Split(New String() {ResourceStrings.Comma()}, StringSplitOptions.RemoveEmptyEntries)

                    For Each EntityObjectProperty As String In EntityObject
                        ' Surrounding double quotes are trimmed from each property, and the
                        ' segment after the first colon becomes the web, list or item id.
                        EntityObjectProperty = EntityObjectProperty.TrimEnd(""""c).TrimStart(""""c)

                        If EntityObjectProperty.StartsWith(ResourceStrings.WebIdKey(), StringComparison.InvariantCultureIgnoreCase) Then
                            webId = EntityObjectProperty.Split(":"c)(1).TrimStart(""""c)

                        ElseIf EntityObjectProperty.StartsWith(ResourceStrings.ListIdKey(), StringComparison.InvariantCultureIgnoreCase) Then
                            listId = EntityObjectProperty.Split(":"c)(1).TrimStart(""""c)

                        ElseIf EntityObjectProperty.StartsWith(ResourceStrings.ItemIdKey(), StringComparison.InvariantCultureIgnoreCase) Then
                            itemId = EntityObjectProperty.Split(":"c)(1)
                        End If
                    Next

                    If webId Is Nothing Then
                        targetWeb = Site
                        If targetWeb IsNot Nothing Then
                            If listId Is Nothing Then
                                targetList = ListContext
                            Else
                                targetList = targetWeb.GetSiteCollectionByName(list.ListTitle)
                            End If

                            If targetList IsNot Nothing Then
                                targetItem = targetList.FindItem(item.ServerRelativeUrl)

                                If targetItem IsNot Nothing Then
                                    linkedItems.Append(ResourceStrings.LinkedItemJson1() & targetItem.ItemId.ToString() & ResourceStrings.LinkedItemJson2() & targetWeb.WebId.ToString() & ResourceStrings.LinkedItemJson3() & targetList.ListId.ToString() & ResourceStrings.LinkedItemJson4())
                                    linkedItems.Append(ResourceStrings.Comma())
                                Else
                                    message &= ResourceStrings.OpenBracket() & entry & ResourceStrings.LinkedItemNotFoundMessage()
                                End If
                            Else
                                message &= ResourceStrings.OpenBracket() & entry & ResourceStrings.LinkedItemNotFoundMessage()
                            End If

                        Else
                            message &= ResourceStrings.OpenBracket() & entry & ResourceStrings.LinkedItemNotFoundMessage()
                        End If

                    Else
                        ' An entry is resolved only when its web id equals OwnerSite's WebId;
                        ' otherwise web stays Nothing and the entry adds neither a link nor a
                        ' message.
                        If Object.Equals(OwnerSite.WebId, New Guid(webId)) Then
                            web = OwnerSite
                        End If

                        If web IsNot Nothing Then
                            list = web.GetSiteCollectionById(listId)

                            If list IsNot Nothing Then
                                ' itemId is converted with CInt before the item lookup.
                                item = list.GetItemById(CInt(itemId))

                                If item IsNot Nothing Then
                                    ' The item's full URL, built from the site root and the item's
                                    ' server-relative URL, is resolved again, and objectType, read
                                    ' right after, tells a file from a list item.
                                    Dim resolvedObject As Object = Connection.LegacyCollector.GetObjectByUrl(Site.Root.SiteUrl & item.ServerRelativeUrl, objectType)

                                    If objectType = RemoteObjectType.File Then
                                        'File
                                        Dim fileObject = CType(resolvedObject, ResourceLinkRewriter)

                                        ' For a file the ids are taken from its parent list and
                                        ' that list's web, replacing the ids parsed from the
                                        ' entry; the list-item case below does the same.
                                        webId = fileObject.ParentList.Context.WebId.ToString()
                                        listId = fileObject.ParentList.ListId.ToString()
                                        itemId = CStr(fileObject.ItemId)

                                        targetWeb = fileObject.ParentList.Context

                                    ElseIf objectType = RemoteObjectType.ListItem Then
                                        'ListItem
                                        Dim listItem = CType(resolvedObject, ItemNode)

                                        webId = listItem.ParentList.Context.WebId.ToString()
                                        listId = listItem.ParentList.ListId.ToString()
                                        itemId = CStr(listItem.ItemId)

                                        targetWeb = listItem.ParentList.Context
                                    Else
                                        message &= ResourceStrings.OpenBracket() & entry & ResourceStrings.LinkedItemNotFoundMessage()
                                    End If

                                    ' A resolved target whose web key differs from the key of the
                                    ' current list's web is rejected with the other-site message.
                                    If Not String.IsNullOrEmpty(webId) AndAlso targetWeb IsNot Nothing Then
                                        Dim targetKey As String = ResolveObjectKey(targetWeb)
                                        Dim currentKey As String = ResolveObjectKey(_listContext.Context)

                                        If Not String.Equals(targetKey, currentKey, StringComparison.InvariantCultureIgnoreCase) Then
                                            message &= ResourceStrings.OpenBracket() & entry & ResourceStrings.LinkedItemOtherSiteMessage()
                                        End If
                                    End If

                                    ' Because message was cleared for this entry, an empty message
                                    ' here means every check passed, and the entry's JSON is
                                    ' appended with a trailing comma.
                                    If String.IsNullOrEmpty(message) Then
                                        linkedItems.Append(ResourceStrings.LinkedItemJson1() & itemId & ResourceStrings.LinkedItemJson2() & webId & ResourceStrings.LinkedItemJson3() & listId & ResourceStrings.LinkedItemJson4())
                                        linkedItems.Append(ResourceStrings.Comma())
                                    End If

                                Else
                                    message &= ResourceStrings.OpenBracket() & entry & ResourceStrings.LinkedItemNotFoundMessage()
                                End If
                            Else
                                message &= ResourceStrings.OpenBracket() & entry & ResourceStrings.LinkedItemNotFoundMessage()
                            End If
                        End If
                    End If

                    ' Per-entry messages are collected so the final message lists the problems of
                    ' all entries.
                    linkedMessages.Append(message)
                Next
                message = linkedMessages.ToString()
                ' The trailing comma is trimmed and the entries are wrapped in brackets; if no
                ' entry was accepted, value keeps the bracket-stripped input.
                If Not String.IsNullOrEmpty(linkedItems.ToString()) Then
                    value = ResourceStrings.OpenBracket() & linkedItems.ToString().Trim().TrimEnd(","c) & ResourceStrings.CloseBracket()
                End If
                convertedValue = value

            Case Else
                ' Unlisted types get the S flag and are passed through unchanged.
                typeFlag = "S"c
                convertedValue = value
        End Select

        ' This guards against a null convertedValue, so the caller receives a string even when a
        ' branch assigned Nothing.
        If convertedValue Is Nothing Then
            convertedValue = String.Empty
        End If

        ' Connections below version 2 get value wrapped by RpcValueFormat with the type flag, the
        ' access flag and the value; newer ones get the bare value, and a null value leaves
        ' rpcValue empty.
        If value IsNot Nothing Then
            If Site.Connection.SharePointVersion < 2 Then
                rpcValue = String.Format(ResourceStrings.RpcValueFormat(), typeFlag, accessFlag, value)
            Else
                rpcValue = value
            End If
        End If

        ' An empty message means no branch found a problem; problems from every branch reach the
        ' caller through this one string.
        Return message

    End Function

End Class
End Namespace
