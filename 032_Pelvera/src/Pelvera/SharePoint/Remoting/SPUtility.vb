' Turns raw text returned by SharePoint remote calls into .NET values and display strings:
' version, boolean, number and date text, XML attributes and child elements, and the ";#"-tagged
' lookup, user and taxonomy values. LoadProperties is the main consumer. For each field of a list
' it reads the item's matching "ows_" attribute, sends it through the helpers chosen by the
' field's type, and writes the results into two hashtables owned by the caller. The rest converts
' permission flag enums: rights to base permissions, and masks to comma-separated names and back
' through ParsePermissionLevel. Many helpers catch their own exceptions, log them through
' ErrorLog.ActiveErrorLogWriter and return a fallback instead of throwing.
Imports System.Web
Imports System.Text
Imports System.Xml
Imports System.IO
Imports System.Globalization
Imports Pelvera.Windows.Application.Text
Imports Pelvera.Windows.Application.Logging


Namespace Pelvera.SharePoint.Remoting
''' <summary>
''' The class declares no fields, so its methods share no state and can be called in any order;
''' every member except ConvertSitePermissionsToString is Shared.
''' </summary>
Public Class SPUtility

    ''' <summary>
    '''     Converts a version string such as "12.0" to a <see cref="Version" />.
    ''' </summary>
    ''' <param name="versionString">The version string to be converted.</param>
    ''' <returns>The equivalent <see cref="Version" />.</returns>
    Public Shared Function ConvertToVersion(versionString As String) As Version
        ' index starts at -1 so the log entry in the catch block shows -1 when IndexOf itself
        ' failed, for example on a Nothing input.
        Dim index As Integer = -1
        Dim major As Integer = 0
        Dim minor As Integer = 0
        ' The empty Version (0.0) is the fallback whenever the parse or the constructor below
        ' throws.
        Dim result As Version = New Version()
        Try
            ' Only the first dot splits the text, so "12.0" gives major 12 and minor 0.
            index = versionString.IndexOf("."c)
            If index > -1 Then
                ' A failed TryParse writes 0 into its output. For "12.0.4518" the minor text is
                ' "0.4518", which is not an integer, so minor becomes 0 and the result is 12.0.
                Integer.TryParse(versionString.Substring(0, index), major)
                Integer.TryParse(versionString.Substring(index + 1), minor)
            Else
                ' Text without a dot is read as the major number alone, so "14" gives 14.0; text
                ' that is not a number gives 0.0.
                Integer.TryParse(versionString, major)
            End If
            ' The Version constructor throws on a negative part, so "-1.0" lands in the catch
            ' block and 0.0 is returned.
            result = New Version(major, minor)
        Catch ex As Exception
            ' The index is logged with the input so a split failure can be told apart from a
            ' constructor failure.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPUtility", "ConvertToVersion", ex.Message, versionString, index)
        End Try
        Return result
    End Function

    ''' <summary>
    '''     Converts a string to a boolean, falling back to the given default value.
    ''' </summary>
    Public Shared Function ConvertToBoolean(value As String, [default] As Boolean) As Boolean
        ' Boolean.TryParse accepts only "True" or "False" in any letter case, with surrounding
        ' white space allowed. Anything else, such as "1", "yes" or Nothing, gives back [default].
        Dim result As Boolean = [default]
        Try
            ' TryParse sets result to False when it fails, so the default has to be assigned again
            ' here. Without that, a default of True would come back as False.
            If Not Boolean.TryParse(value, result) Then result = [default]
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPUtility", "ConvertToBoolean", ex.Message)
        End Try
        Return result
    End Function

    ''' <summary>
    ''' A missing attribute gives an empty string, never Nothing, so callers can compare the result
    ''' to String.Empty directly.
    ''' </summary>
    Public Shared Function GetAttributeValueAsString(attributeName As String, node As XmlElement) As String
        Dim value As String = String.Empty
        If node.HasAttribute(attributeName) Then value = node.Attributes(attributeName).Value
        Return value
    End Function

    ''' <summary>
    ''' The default is returned both when the attribute is absent and when its text is not an
    ''' integer.
    ''' </summary>
    Public Shared Function GetAttributeValueAsInteger(attributeName As String, fieldNode As XmlElement, Optional defaultValue As Integer = 0) As Integer
        Dim value As Integer
        Dim text As String = String.Empty
        value = defaultValue
        If fieldNode.HasAttribute(attributeName) Then
            text = fieldNode.Attributes(attributeName).Value
            ' TryParse sets value to 0 on failure, so defaultValue is restored here. For text
            ' "abc" with defaultValue 5, the result is 5 and not 0.
            If Not Integer.TryParse(text, value) Then value = defaultValue
        End If
        Return value
    End Function

    ''' <summary>
    ''' With AllowThousands and the invariant culture, "1,234.5" parses to 1234.5, while a comma
    ''' used as a decimal mark, as in "1,5", reads as 15.
    ''' </summary>
    Public Shared Function GetAttributeValueAsDouble(attributeName As String, fieldNode As XmlElement, Optional defaultValue As Double = 0) As Double
        Dim value As Double
        Dim text As String = String.Empty
        value = defaultValue
        If fieldNode.HasAttribute(attributeName) Then
            text = fieldNode.Attributes(attributeName).Value
            ' Parsed with the invariant culture's number format. A failed parse restores
            ' defaultValue, because TryParse overwrites value with 0.
            If Not Double.TryParse(text, NumberStyles.Float Or NumberStyles.AllowThousands, CultureInfo.InvariantCulture, value) Then value = defaultValue
        End If
        Return value
    End Function

    ''' <summary>
    ''' Only text equal to "TRUE" in any letter case gives True. "1", "yes" or a missing attribute
    ''' all give False, and unlike ConvertToBoolean there is no caller-supplied default.
    ''' </summary>
    Public Shared Function GetAttributeValueAsBoolean(attributeName As String, node As XmlElement) As Boolean
        Dim value As Boolean = False
        If node.HasAttribute(attributeName) Then
            Dim text As String = node.Attributes(attributeName).Value
            ' String.Compare with ignoreCase True returns 0 for "true", "True" and "TRUE" alike.
            value = (String.Compare(text, "TRUE", True) = 0)
        End If
        Return value
    End Function

    ''' <summary>
    '''     Parses a date in the form yyyy-MM-dd HH:mm:ss, falling back to an invariant parse.
    ''' </summary>
    Public Shared Function GetDateObject(objDate As Object) As DateTime
        ' A Nothing argument throws here, before the Try block, so that case reaches the caller as
        ' an exception.
        Dim dateText As String = objDate.ToString()
        ' The returned value carries no sign of which path produced it. A result equal to the
        ' current time may mean both parses failed.
        Dim result As DateTime = DateTime.Now
        Try
            Dim dayPart, hourPart, minutePart, monthPart, secondPart As Integer
            ' The fast path reads fixed character positions: year from 0-3, month 5-6, day 8-9,
            ' hour 11-12, minute 14-15, second 17-18. The separators at positions 4, 7, 10, 13 and
            ' 16 are never checked, so any single separator character works.
            Dim yearPart As Integer = CInt(dateText.Substring(0, 4))
            monthPart = CInt(dateText.Substring(5, 2))
            dayPart = CInt(dateText.Substring(8, 2))
            hourPart = CInt(dateText.Substring(11, 2))
            minutePart = CInt(dateText.Substring(14, 2))
            secondPart = CInt(dateText.Substring(17, 2))
            ' Text that is too short makes Substring throw, and out-of-range parts such as month
            ' 13 make the DateTime constructor throw. Both cases fall through to the
            ' invariant-culture parse.
            result = New DateTime(yearPart, monthPart, dayPart, hourPart, minutePart, secondPart)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("RpcRequestManager", "GetDateObject1", ex.Message)
            Try
                ' The second attempt lets DateTime.Parse handle other layouts, such as ISO text
                ' with a "T" separator. It uses the invariant culture so the result does not
                ' depend on the machine's regional settings.
                result = DateTime.Parse(dateText, CultureInfo.InvariantCulture)
            Catch parseEx As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("RpcRequestManager", "GetDateObject2", ex.Message)
                ' When both attempts fail, the current local time is returned instead of an
                ' exception.
                result = DateTime.Now
            End Try
        End Try
        Return result
    End Function

    ''' <summary>
    '''     Reads the whole stream into a byte array and disposes the stream.
    ''' </summary>
    Public Shared Function ToByteArray(contentStream As Stream) As Byte()
        ' The Using block takes ownership of contentStream and disposes it on return, so callers
        ' must not use the stream after this call.
        Using inputStream As Stream = contentStream
            Dim chunk As Byte()
            Dim bytesRead As Integer
            Dim offset As Integer
            Dim content As Byte()
            offset = 0
            ' The buffer is sized from Length before reading, so the stream must support Length
            ' and Seek. A length above Integer.MaxValue overflows in CInt.
            content = New Byte(CInt(inputStream.Length) - 1) {}
            chunk = New Byte(1023) {}
            ' The stream is rewound first, so bytes already consumed by an earlier reader are
            ' still copied.
            inputStream.Seek(0L, SeekOrigin.Begin)
            ' The stream is read in blocks of at most 1024 bytes. For a 2500-byte stream the reads
            ' return 1024, 1024 and 452 bytes, then 0, and offset ends at 2500.
            bytesRead = inputStream.Read(chunk, 0, 1024)
            While bytesRead > 0
                ' Each block is copied at the running offset. If the stream delivers fewer bytes
                ' than Length reported, the tail of content stays zero-filled.
                Buffer.BlockCopy(chunk, 0, content, offset, bytesRead)
                offset += bytesRead
                bytesRead = inputStream.Read(chunk, 0, 1024)
            End While
            Return content
        End Using
    End Function

    Public Shared Function ParseUserValueFromListItemVersionResult(userValue As String) As String
        Dim result As String = String.Empty
        Dim startIndex, endIndex As Integer
        Try
            ' Nothing, empty or blank input gives String.Empty; any other input starts as the
            ' whole string, so text without the ",#" marker comes back unchanged.
            If Not String.IsNullOrWhiteSpace(userValue) Then
                result = userValue
                ' The result is the text between the first ",#" and the next comma. For
                ' "7;#Name,#login,#mail", ",#" is at index 7, the start moves to 9, the next comma
                ' is at 14, and "login" is returned.
                startIndex = userValue.IndexOf(",#")
                If startIndex > -1 Then
                    startIndex += 2
                    endIndex = userValue.IndexOf(",", startIndex)
                    ' When no comma follows the marker, or it comes right after it, the whole
                    ' input is kept rather than an empty piece.
                    If endIndex > -1 And endIndex > startIndex Then result = userValue.Substring(startIndex, endIndex - startIndex)
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPUtility", "ParseUserValueFromListItemVersionResult", ex.Message)
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Input looks like "7;#Name". The id before ";#" is looked up on the web, and the text after
    ''' it is used when the lookup gives nothing.
    ''' </summary>
    Public Shared Function GetSingleUser(taggedUser As String, associatedWeb As SPWeb) As String
        Dim userId As String = String.Empty
        Dim userName As String = String.Empty
        ' Without a ";#" marker both helpers return the whole string, so for plain "Name" that
        ' text is sent to QueryUserName as the id.
        userId = GetTaggedID(taggedUser)
        userName = TrimTaggedID(taggedUser)
        Dim queriedName As String
        ' Trim is called on userId, so a Nothing taggedUser has already thrown in GetTaggedID
        ' before this point.
        If userId.Trim() <> String.Empty Then
            queriedName = associatedWeb.QueryUserName(userId)
            ' A Nothing or empty answer from QueryUserName keeps the name taken from the tagged
            ' value.
            If queriedName IsNot Nothing AndAlso queriedName <> String.Empty Then userName = queriedName
        End If
        Return userName
    End Function

    Public Shared Function GetMultiUser(value As String, associatedWeb As SPWeb) As String
        Dim userId As Integer
        Dim result As String
        Dim index As Integer
        Dim parts As String()
        Dim userName As String
        ' Input alternates ids and names, as in "7;#Alpha;#9;#Beta", which splits into "7",
        ' "Alpha", "9", "Beta". Empty pieces are dropped, so an empty name shifts the pairing by
        ' one.
        parts = value.Split(New String() {";#"}, StringSplitOptions.RemoveEmptyEntries)
        result = String.Empty
        index = 0
        For Each part As String In parts
            ' Only pieces that parse as integers are treated as ids. A display name made only of
            ' digits is therefore also looked up as an id.
            If Integer.TryParse(part, userId) Then
                userName = associatedWeb.QueryUserName(CStr(userId))
                ' Every name found is followed by ";", so the result always ends with ";" when it
                ' is not empty, as in "Alpha;Beta;".
                If userName IsNot Nothing AndAlso userName <> String.Empty Then
                    result = result & userName & ";"
                ElseIf index + 1 < parts.Length Then
                    userName = parts(index + 1)
                    result = result & userName & ";"
                End If
            End If
            index += 1
        Next
        Return result
    End Function

    ''' <summary>
    ''' Only the first ";#" counts: "1;#A;#2;#B" becomes "A;#2;#B". Text without the marker is
    ''' returned unchanged, and Nothing throws.
    ''' </summary>
    Public Shared Function TrimTaggedID(value As String) As String
        If Not (value.IndexOf(";#") < 0) Then value = value.Substring(value.IndexOf(";#") + 2)
        Return value
    End Function

    ''' <summary>
    ''' Mirrors TrimTaggedID: "7;#Name" gives "7", and text without ";#" is returned whole, so
    ''' callers cannot tell a bare id from a bare name.
    ''' </summary>
    Public Shared Function GetTaggedID(value As String) As String
        If Not (value.IndexOf(";#") < 0) Then value = value.Substring(0, value.IndexOf(";#"))
        Return value
    End Function

    Public Shared Function GetMultiValue(value As String) As String
        Dim result As String
        Dim joined As String
        Dim parts As String()
        Dim index As Integer
        Try
            ' Only the entries at odd positions (1, 3, 5, …) of the split array are kept; the
            ' entries at even positions are skipped.
            parts = RpcText.SplitRpcMultiValueString(value)
            joined = String.Empty
            ' With an even-length array such as "1", "A", "2", "B", the loop visits indexes 1 and
            ' 3.
            For index = 1 To parts.Length - 1 Step 2
                ' Each kept entry is escaped and then closed with " ;#". The order of the two
                ' Replace calls matters: "x;;#y" first becomes "x;#y" and then "x;;#y". So ";#"
                ' inside an entry always leaves as ";;#", and a doubled ";;" is collapsed first.
                joined = joined & parts(index).Replace(";;", ";").Replace(";#", ";;#") & " ;#"
            Next
            ' With a leading ";#", entries "A" and "B" give ";#A ;#B ;#". When no entry was kept,
            ' the result is String.Empty.
            If joined.Trim() <> String.Empty Then
                result = ";#" & joined
            Else
                result = String.Empty
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPUtility", "GetMultiValue", ex.Message)
        End Try
        Return result
    End Function

    Public Shared Function GetSingleValue(value As String) As String
        ' The id prefix is dropped and the rest trimmed, so "3;#Item" becomes "Item". A Nothing
        ' input throws inside TrimTaggedID.
        Dim trimmed As String = TrimTaggedID(value).Trim()
        If Not String.IsNullOrEmpty(trimmed) Then
            ' A value that holds no ";" is returned as plain text. Only values with a semicolon
            ' are wrapped.
            If Not (trimmed.IndexOf(";") < 0) Then
                ' The wrapping matches GetMultiValue for a single entry: "A;B" becomes ";#A;B ;#".
                Return ";#" & trimmed.Replace(";;", ";").Replace(";#", ";;#") & " ;#"
            Else
                Return trimmed
            End If
        Else
            Return String.Empty
        End If
    End Function

    Public Shared Function GetTaggedTermGuid(value As String) As Guid
        ' The GUID is the text after the last "|", so a label that itself contains "|" still
        ' yields the right tail.
        Dim separatorIndex As Integer = value.LastIndexOf("|")
        Dim termGuid As Guid = Guid.Empty
        Try
            ' Without a "|" the result stays Guid.Empty. Text after the bar that is not
            ' GUID-shaped makes the Guid constructor throw and is handled below.
            If Not (separatorIndex < 0) Then termGuid = New Guid(value.Substring(separatorIndex + 1))
        Catch ex As Exception
            termGuid = Guid.Empty
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPUtility", "GetTaggedTermGuid", ex.Message)
        End Try
        Return termGuid
    End Function

    Public Shared Function GetSingleTaxonomyGuid(field As SPField, value As String, ByRef errorMessage As String) As Guid
        Dim termId As String = String.Empty
        Dim termGuid As String = String.Empty
        ' errorMessage is cleared first, so a blank lookup id returns with an empty message even
        ' though no GUID was found.
        errorMessage = String.Empty
        ' Only the lookup id before ";#" is used. For "12;#Term" the lookup is made with "12", and
        ' the label text is ignored here.
        termId = GetTaggedID(value)
        Dim result As Guid
        ' The lookup's return value is kept as the error message, and termGuid is read afterwards.
        If Not String.IsNullOrEmpty(termId.Trim()) Then errorMessage = field.GetTermGuidByLookupId(termId, termGuid)
        ' When termGuid is still empty after the lookup step, Guid.Empty is returned and
        ' errorMessage holds whatever the lookup reported.
        If String.IsNullOrEmpty(termGuid) Then
            Return Guid.Empty
        Else
            ' Text that is not a valid GUID makes this constructor throw. No exception is caught
            ' in this method.
            result = New Guid(termGuid)
            Return result
        End If
    End Function

    Public Shared Function GetMultiTaxonomyValue(field As SPField, value As String) As String
        Dim lookupId As Integer
        Dim builder As StringBuilder
        Dim parts As String()
        Dim termGuid As String = String.Empty
        builder = New StringBuilder()
        Dim index As Integer
        Dim errorMessage As String
        Dim termLabel As String
        Dim termGuidValue As Guid
        ' Two input shapes are handled. Text with ";#" is a list of id and label pairs, and
        ' anything else is treated as ";"-separated "label|guid" entries.
        If value.IndexOf(";#") >= 0 Then
            ' "12;#Alpha;#15;#Beta" splits into "12", "Alpha", "15", "Beta". Even indexes hold
            ' lookup ids and the following odd index holds the label.
            parts = value.Split(New String() {";#"}, StringSplitOptions.RemoveEmptyEntries)
            For index = 0 To parts.Length - 1
                Try
                    If index Mod 2 = 0 Then
                        ' CInt throws on a non-numeric id. The Try inside the loop logs that pair
                        ' and moves on to the next index, so one bad pair does not stop the rest.
                        lookupId = CInt(parts(index))
                        errorMessage = field.GetTermGuidByLookupId(CStr(lookupId), termGuid)
                        ' A path is added only when the lookup reported no error and produced a
                        ' GUID; otherwise the error text is logged and the pair is skipped.
                        If String.IsNullOrEmpty(errorMessage) And Not String.IsNullOrEmpty(termGuid) Then
                            ' parts(index + 1) is the label of the pair. An array with an odd
                            ' count throws here for the last id, and that exception is caught
                            ' below.
                            builder.AppendFormat("{0};", field.GetTermPathByGuid(termGuid, parts(index + 1)))
                        Else
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPUtility", "GetMultiTaxonomyValue", errorMessage)
                        End If
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPUtility", "GetMultiTaxonomyValue", "Looping", ex.Message)
                End Try
            Next
        Else
            termLabel = String.Empty
            ' In this shape each entry is "label|guid". GetTaggedTermGuid takes the text after the
            ' last bar, and entries without one yield Guid.Empty and are skipped.
            parts = value.Split(New String() {";"}, StringSplitOptions.RemoveEmptyEntries)
            For Each part As String In parts
                Try
                    termGuidValue = GetTaggedTermGuid(part)
                    ' termLabel stays empty in this branch, so GetTermPathByGuid gets only the
                    ' GUID and no label.
                    If termGuidValue <> Guid.Empty Then builder.AppendFormat("{0};", field.GetTermPathByGuid(termGuidValue.ToString(), termLabel))
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPUtility", "GetMultiTaxonomyValue-version history", "Looping", part, ex.Message)
                End Try
            Next
        End If
        ' Every appended path ends with ";", and TrimEnd removes the trailing separators. Two
        ' resolved terms give "pathA;pathB", and none gives an empty string.
        Return builder.ToString().TrimEnd(";"c)
    End Function

    Public Shared Sub SetAttributeValueV3webparts(nodes As XmlNodeList, AttributeName As String, Value As String)
        Try
            ' Only the first node of the list is searched. An empty list makes nodes(0) return
            ' Nothing, and the resulting exception is caught and logged.
            If nodes(0).ChildNodes IsNot Nothing Then
                For Each childNode As XmlNode In nodes(0).ChildNodes
                    ' A child matches when its "name" attribute equals AttributeName exactly and
                    ' its inner text is not empty. A property whose text is currently empty is
                    ' therefore never updated.
                    If childNode.Attributes IsNot Nothing AndAlso childNode.Attributes("name") IsNot Nothing AndAlso childNode.Attributes("name").Value.Equals(AttributeName) AndAlso Not childNode.InnerText.Equals(String.Empty) Then
                        ' Setting InnerText replaces any child markup of the node with the plain
                        ' text Value.
                        childNode.InnerText = Value
                        ' Only the first matching child is changed, so duplicate names later in
                        ' the list keep their old text.
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPUtility", "SetAttributeValueV3webparts", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the value that SetAttributeValueV3webparts writes, using the same matching rule, so
    ''' both methods always see the same node.
    ''' </summary>
    Public Shared Function GetAttributeValueV3webparts(nodes As XmlNodeList, AttributeName As String) As String
        Dim result As String = String.Empty
        Try
            If nodes(0).ChildNodes IsNot Nothing Then
                For Each childNode As XmlNode In nodes(0).ChildNodes
                    ' A child with the right name but empty text is skipped, so an empty
                    ' String.Empty result means either no match or only empty matches.
                    If childNode.Attributes IsNot Nothing AndAlso childNode.Attributes("name") IsNot Nothing AndAlso childNode.Attributes("name").Value.Equals(AttributeName) AndAlso Not childNode.InnerText.Equals(String.Empty) Then
                        result = childNode.InnerText
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPUtility", "SetAttributeValueV3webparts", ex.Message)
        End Try
        Return result
    End Function

    Public Shared Function GetNodeValueAsString(nodeName As String, node As XmlElement) As String
        Dim value As String = String.Empty
        ' The XmlElement indexer returns the first child element with that name. Only that child
        ' is read, and a missing child gives String.Empty.
        If node(nodeName) IsNot Nothing Then value = node(nodeName).InnerText
        Return value
    End Function

    Public Shared Function GetNodeValueAsBoolean(nodeName As String, node As XmlElement) As Boolean
        Dim value As Boolean = False
        If node(nodeName) IsNot Nothing Then
            Dim text As Object = node(nodeName).InnerText
            ' As with GetAttributeValueAsBoolean, only "TRUE" in any letter case gives True; a
            ' missing child element gives False.
            value = (String.Compare(CStr(text), "TRUE", True) = 0)
        End If
        Return value
    End Function

    ''' <summary>
    ''' Maps the numeric moderation status to its label.
    ''' </summary>
    Public Shared Function GetApprovalStatusText(approvalStatus As Integer) As String
        Select Case approvalStatus
            Case 0
                Return "Approved"
            Case 1
                Return "Rejected"
            Case 2
                Return "Pending"
            Case 3
                Return "Draft"
            Case 4
                Return "Scheduled"
            ' Unknown codes come back as their digits, so 7 gives "7" and the result is never
            ' empty.
            Case Else
                Return CStr(approvalStatus)
        End Select
    End Function

    ''' <summary>
    '''     Loads the field values of a list item from its RPC result node into the metadata and property tables.
    ''' </summary>
    Public Shared Function LoadProperties(fileNode As XmlElement, containingList As SPList, ByRef metadataTable As Hashtable, ByRef properties As Hashtable, ByRef createdBy As String, ByRef modifiedBy As String) As Object
        ' Inputs are the item's result node, its list, and the two tables to fill. metadataTable
        ' receives display values keyed by the field's internal name, and properties receives
        ' values keyed by the RPC name from GetRpcInternalName. createdBy and modifiedBy are set
        ' only when Author and Editor attributes are present. The return value is always Nothing.
        Dim field As SPField
        Dim attributeName As String
        Dim propertyName As String
        Dim moderationStatus As String
        Dim fieldType As String
        Dim fieldValue As String
        Dim existingValue As String
        Dim dateValue As DateTime
        Dim culture As CultureInfo
        Dim calculatedDate As DateTime
        Dim calculatedCulture As CultureInfo
        Dim relatedAttributeName As String
        Dim errorMessage As String
        Dim termGuid As String
        Dim lookupTermGuid As Guid
        Dim existingTermGuid As Guid
        Dim termLabel As String
        Dim existingTermValue As String
        ' properties is created when the caller passes Nothing, so from here on it always refers
        ' to a table and the later IsNot Nothing guards always pass.
        If properties Is Nothing Then properties = New Hashtable()
        ' Each field is handled inside its own Try, so a failure on one field is logged and the
        ' loop goes on to the next. Values written for that field before the failure stay in the
        ' tables.
        For Each field In containingList.Fields
            Try
                ' Result attributes are named "ows_" plus the internal name. HtmlDecode turns
                ' entity-encoded characters in the internal name back into plain characters before
                ' the lookup.
                attributeName = HttpUtility.HtmlDecode("ows_" & field.InternalName)
                propertyName = RpcText.GetRpcInternalName(field.InternalName)
                ' metadataTable must not be Nothing. Otherwise this line throws for every field,
                ' each field is logged, and nothing is loaded.
                If Not metadataTable.ContainsKey(field.InternalName) Then metadataTable.Add(field.InternalName, Nothing)
                ' Every field of the list gets an entry in both tables. When the item has no
                ' attribute for it, the entry is set to an empty string in the Else branch below.
                If fileNode.HasAttribute(attributeName) Then
                    ' The moderation status is matched by attribute name rather than by field
                    ' type, so it never reaches the type Select below.
                    If attributeName = "ows__ModerationStatus" Then
                        moderationStatus = fileNode.Attributes(attributeName).Value
                        ' CInt throws on a non-numeric status, which skips this field through the
                        ' catch block. The text comes from the list's own GetApprovalStatusText.
                        metadataTable(field.InternalName) = containingList.GetApprovalStatusText(CInt(moderationStatus))
                        If properties IsNot Nothing Then properties(propertyName) = containingList.GetApprovalStatusText(CInt(moderationStatus))
                    Else
                        fieldType = field.Type
                        fieldValue = fileNode.Attributes(attributeName).Value
                        Select Case fieldType
                            ' Multi-line text fields.
                            Case "Note"
                                metadataTable(field.InternalName) = fieldValue
                                If properties IsNot Nothing Then
                                    ' A value already in properties wins over the server value.
                                    ' Its literal backslash sequences "\r\n" and "\n" are turned
                                    ' into real line breaks, and the result is copied into
                                    ' metadataTable as well.
                                    If properties.ContainsKey(propertyName) Then
                                        existingValue = CStr(properties(propertyName))
                                        If existingValue IsNot Nothing AndAlso existingValue <> String.Empty Then
                                            ' "\r\n" is replaced before "\n". In the other order
                                            ' the "\n" inside "\r\n" would be replaced first,
                                            ' leaving a stray "\r" in front of a real line break.
                                            existingValue = existingValue.Replace("\r\n", vbCrLf)
                                            existingValue = existingValue.Replace("\n", vbCrLf)
                                            properties(propertyName) = existingValue
                                            metadataTable(field.InternalName) = existingValue
                                        End If
                                    Else
                                        ' With no earlier value, the server text is stored
                                        ' unchanged. An existing but empty value is left as it is,
                                        ' and properties keeps it empty.
                                        properties(propertyName) = fieldValue
                                    End If
                                End If
                            Case "DateTime"
                                ' The tagged id is dropped first, so "5;#" followed by the date
                                ' text still reaches GetDateObject as plain date text.
                                fieldValue = TrimTaggedID(fieldValue)
                                dateValue = GetDateObject(fieldValue)
                                ' The list's Locale picks the output culture. Passing False
                                ' ignores user overrides on the machine, so the text depends only
                                ' on the locale.
                                culture = New CultureInfo(containingList.Locale, False)
                                ' ToString with a DateTimeFormatInfo uses the general "G" pattern
                                ' of that culture: short date plus long time.
                                metadataTable(field.InternalName) = dateValue.ToString(culture.DateTimeFormat)
                                If properties IsNot Nothing Then
                                    properties(propertyName) = dateValue.ToString(culture.DateTimeFormat)
                                    ' For webs of the SharePoint2007 family or later, the Modified
                                    ' field also fills vti_timelastmodified with the same text.
                                    ' Earlier families take that key from the Lookup branch
                                    ' instead.
                                    If containingList.ParentWeb.Version.Family >= SPVersionFamily.SharePoint2007 And field.InternalName.Equals("Modified", StringComparison.InvariantCultureIgnoreCase) Then properties("vti_timelastmodified") = dateValue.ToString(culture.DateTimeFormat)
                                End If
                            ' These values are stored without their tagged id prefix, in both
                            ' tables.
                            Case "Computed", "File"
                                metadataTable(field.InternalName) = TrimTaggedID(fieldValue)
                                properties(propertyName) = TrimTaggedID(fieldValue)
                            Case "Calculated"
                                fieldValue = TrimTaggedID(fieldValue)
                                metadataTable(field.InternalName) = fieldValue
                                ' Calculated fields always store the trimmed text in
                                ' metadataTable. Only results typed DateTime are reformatted, and
                                ' only those are written to properties; other calculated results
                                ' leave properties untouched.
                                If field.ResultType = "DateTime" Then
                                    calculatedDate = GetDateObject(fieldValue)
                                    calculatedCulture = New CultureInfo(containingList.Locale, False)
                                    metadataTable(field.InternalName) = calculatedDate.ToString(calculatedCulture.DateTimeFormat)
                                    If properties IsNot Nothing Then properties(propertyName) = calculatedDate.ToString(calculatedCulture.DateTimeFormat)
                                End If
                            Case "User"
                                ' The text after the first "#" is kept, so "7;#Name" gives "Name".
                                ' Without a "#", IndexOf returns -1, the start becomes 0 and the
                                ' whole value is kept.
                                If field.InternalName.Equals("Editor", StringComparison.InvariantCultureIgnoreCase) Then modifiedBy = fieldValue.Substring(fieldValue.IndexOf("#") + 1)
                                If field.InternalName.Equals("Author", StringComparison.InvariantCultureIgnoreCase) Then createdBy = fieldValue.Substring(fieldValue.IndexOf("#") + 1)
                                ' The display value is resolved through the web's user lookup, and
                                ' falls back to the name carried in the tagged value.
                                fieldValue = GetSingleUser(fieldValue, containingList.ParentWeb)
                                metadataTable(field.InternalName) = fieldValue
                                If properties IsNot Nothing Then
                                    properties(propertyName) = fieldValue
                                    ' vti_modifiedby is written only for the SharePoint2007 family
                                    ' exactly, while vti_author below is written for every family.
                                    If containingList.ParentWeb.Version.Family = SPVersionFamily.SharePoint2007 And field.InternalName.Equals("Editor", StringComparison.InvariantCultureIgnoreCase) Then properties("vti_modifiedby") = fieldValue
                                    If field.InternalName.Equals("Author", StringComparison.InvariantCultureIgnoreCase) Then properties("vti_author") = fieldValue
                                End If
                            Case "UserMulti"
                                ' The result ends with ";" after each name, as built by
                                ' GetMultiUser.
                                fieldValue = GetMultiUser(fieldValue, containingList.ParentWeb)
                                metadataTable(field.InternalName) = fieldValue
                                If properties IsNot Nothing Then properties(propertyName) = fieldValue
                            Case "Lookup"
                                ' Single lookups lose their id prefix, and values containing ";"
                                ' are wrapped in ";#…;#" form by GetSingleValue.
                                fieldValue = GetSingleValue(fieldValue)
                                metadataTable(field.InternalName) = fieldValue
                                If properties IsNot Nothing Then
                                    properties(propertyName) = fieldValue
                                    ' On SharePoint2003-family webs the Last_x0020_Modified lookup
                                    ' fills vti_timelastmodified, matching what the DateTime
                                    ' branch does for Modified on later families.
                                    If containingList.ParentWeb.Version.Family = SPVersionFamily.SharePoint2003 And field.InternalName.Equals("Last_x0020_Modified", StringComparison.InvariantCultureIgnoreCase) Then properties("vti_timelastmodified") = fieldValue
                                End If
                            Case "LookupMulti"
                                fieldValue = GetMultiValue(fieldValue)
                                metadataTable(field.InternalName) = fieldValue
                                If properties IsNot Nothing Then properties(propertyName) = fieldValue
                            Case "BusinessData"
                                ' The raw value of the business-data field goes only to
                                ' metadataTable. properties receives the value of the related
                                ' field instead, under that field's RPC name.
                                metadataTable(field.InternalName) = fieldValue
                                relatedAttributeName = HttpUtility.HtmlDecode("ows_" & field.RelatedField)
                                ' If the item has no attribute for the related field, properties
                                ' gets nothing for this field.
                                If fileNode.HasAttribute(relatedAttributeName) Then
                                    fieldValue = fileNode.Attributes(relatedAttributeName).Value
                                    properties(RpcText.GetRpcInternalName(field.RelatedField)) = fieldValue
                                End If
                            Case "TaxonomyFieldType"
                                termGuid = String.Empty
                                termLabel = String.Empty
                                ' The label shown in metadataTable is the text after the id,
                                ' produced by GetSingleValue.
                                termLabel = GetSingleValue(fieldValue)
                                metadataTable(field.InternalName) = termLabel
                                errorMessage = String.Empty
                                existingTermGuid = Guid.Empty
                                ' The GUID is also looked up through the lookup id. It is used
                                ' only when no GUID can be read from a value already held in
                                ' properties.
                                lookupTermGuid = GetSingleTaxonomyGuid(field, fieldValue, errorMessage)
                                If properties IsNot Nothing Then
                                    ' An existing value is read before it is overwritten with the
                                    ' raw server text. Its "label|guid" form supplies the
                                    ' preferred GUID.
                                    If properties.ContainsKey(propertyName) Then
                                        existingTermValue = CStr(properties(propertyName))
                                        properties(propertyName) = fieldValue
                                        If Not String.IsNullOrEmpty(existingTermValue) Then existingTermGuid = GetTaggedTermGuid(existingTermValue)
                                    End If
                                    ' Priority: the GUID from the existing property first, then
                                    ' the lookup result. When neither exists, the lookup's error
                                    ' message is logged and properties keeps the raw server text,
                                    ' or no entry if it had none before.
                                    If existingTermGuid = Guid.Empty Then
                                        If lookupTermGuid = Guid.Empty Then
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFile", "Load", "TaxonomyFieldType", errorMessage)
                                        Else
                                            termGuid = lookupTermGuid.ToString()
                                        End If
                                    Else
                                        termGuid = existingTermGuid.ToString()
                                    End If
                                    ' With a GUID found, the property becomes the term path
                                    ' resolved from the GUID and the label.
                                    If Not String.IsNullOrEmpty(termGuid) Then properties(propertyName) = field.GetTermPathByGuid(termGuid, termLabel)
                                End If
                            Case "TaxonomyFieldTypeMulti"
                                ' The multi-value text is resolved to ";"-joined term paths before
                                ' it is stored in both tables.
                                fieldValue = GetMultiTaxonomyValue(field, fieldValue)
                                metadataTable(field.InternalName) = fieldValue
                                If properties IsNot Nothing Then properties(propertyName) = fieldValue
                            Case Else
                                ' Every other type is stored as the raw attribute text.
                                metadataTable(field.InternalName) = fieldValue
                                properties(propertyName) = fieldValue
                                ' The Title field also fills vti_title, whatever letter case its
                                ' internal name uses.
                                If field.InternalName.Equals("Title", StringComparison.InvariantCultureIgnoreCase) Then properties("vti_title") = fieldValue
                        End Select
                    End If
                Else
                    ' Fields with no attribute on the item are stored as empty strings rather than
                    ' left out, so both tables hold a key for every field in the list.
                    metadataTable(field.InternalName) = String.Empty
                    properties(propertyName) = String.Empty
                End If
            Catch ex As Exception
                ' The field's internal name is logged with the message so the failing column can
                ' be found.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPUtility", "LoadProperties", field.InternalName, ex.Message)
            End Try
        Next
        Return Nothing
    End Function

    ''' <summary>
    '''     Maps file/folder rights to its equivalent <see cref="T:Pelvera.SharePoint.Remoting.SPBasePermission" />.
    ''' </summary>
    ''' <param name="rights">The rights to be mapped.</param>
    ''' <returns>
    '''     The <see cref="T:Pelvera.SharePoint.Remoting.SPBasePermission" /> equivalent of the specified rights.
    ''' </returns>
    Public Shared Function ConvertRightsToBasePermission(rights As SPRights) As SPBasePermission
        Dim sPBasePermission As SPBasePermission = SPBasePermission.EmptyMask
        ' FullMask is tested for exact equality. A rights value that merely contains all FullMask
        ' bits plus others goes through the per-flag mapping below.
        If rights = SPRights.FullMask Then
            sPBasePermission = (sPBasePermission Or SPBasePermission.FullMask)
            Return sPBasePermission
        End If
        ' Each right is tested on its own, mapped by GetEquivalentBasePermission, and ORed into
        ' the result. OpenWeb plus ViewListItems gives Open, ViewFormPages, UseClientIntegration,
        ' UseRemoteAPIs, ViewListItems, OpenItems, ViewVersions and CreateAlerts.
        If (rights And SPRights.AddAndCustomizePages) = SPRights.AddAndCustomizePages Then
            sPBasePermission = (sPBasePermission Or SPUtility.GetEquivalentBasePermission(SPRights.AddAndCustomizePages))
        End If
        If (rights And SPRights.AddDelPrivateWebParts) = SPRights.AddDelPrivateWebParts Then
            sPBasePermission = (sPBasePermission Or SPUtility.GetEquivalentBasePermission(SPRights.AddDelPrivateWebParts))
        End If
        If (rights And SPRights.AddListItems) = SPRights.AddListItems Then
            sPBasePermission = (sPBasePermission Or SPUtility.GetEquivalentBasePermission(SPRights.AddListItems))
        End If
        If (rights And SPRights.ApplyStyleSheets) = SPRights.ApplyStyleSheets Then
            sPBasePermission = (sPBasePermission Or SPUtility.GetEquivalentBasePermission(SPRights.ApplyStyleSheets))
        End If
        If (rights And SPRights.ApplyThemeAndBorder) = SPRights.ApplyThemeAndBorder Then
            sPBasePermission = (sPBasePermission Or SPUtility.GetEquivalentBasePermission(SPRights.ApplyThemeAndBorder))
        End If
        If (rights And SPRights.BrowseDirectories) = SPRights.BrowseDirectories Then
            sPBasePermission = (sPBasePermission Or SPUtility.GetEquivalentBasePermission(SPRights.BrowseDirectories))
        End If
        If (rights And SPRights.BrowseUserInfo) = SPRights.BrowseUserInfo Then
            sPBasePermission = (sPBasePermission Or SPUtility.GetEquivalentBasePermission(SPRights.BrowseUserInfo))
        End If
        If (rights And SPRights.CancelCheckOut) = SPRights.CancelCheckOut Then
            sPBasePermission = (sPBasePermission Or SPUtility.GetEquivalentBasePermission(SPRights.CancelCheckOut))
        End If
        ' CreatePersonalGroups maps to EmptyMask in GetEquivalentBasePermission, so this test adds
        ' nothing to the result.
        If (rights And SPRights.CreatePersonalGroups) = SPRights.CreatePersonalGroups Then
            sPBasePermission = (sPBasePermission Or SPUtility.GetEquivalentBasePermission(SPRights.CreatePersonalGroups))
        End If
        If (rights And SPRights.CreateSSCSite) = SPRights.CreateSSCSite Then
            sPBasePermission = (sPBasePermission Or SPUtility.GetEquivalentBasePermission(SPRights.CreateSSCSite))
        End If
        If (rights And SPRights.DeleteListItems) = SPRights.DeleteListItems Then
            sPBasePermission = (sPBasePermission Or SPUtility.GetEquivalentBasePermission(SPRights.DeleteListItems))
        End If
        If (rights And SPRights.EditListItems) = SPRights.EditListItems Then
            sPBasePermission = (sPBasePermission Or SPUtility.GetEquivalentBasePermission(SPRights.EditListItems))
        End If
        ' ManageListPermissions also maps to EmptyMask, so holding it adds no base permission.
        If (rights And SPRights.ManageListPermissions) = SPRights.ManageListPermissions Then
            sPBasePermission = (sPBasePermission Or SPUtility.GetEquivalentBasePermission(SPRights.ManageListPermissions))
        End If
        If (rights And SPRights.ManageLists) = SPRights.ManageLists Then
            sPBasePermission = (sPBasePermission Or SPUtility.GetEquivalentBasePermission(SPRights.ManageLists))
        End If
        If (rights And SPRights.ManagePersonalViews) = SPRights.ManagePersonalViews Then
            sPBasePermission = (sPBasePermission Or SPUtility.GetEquivalentBasePermission(SPRights.ManagePersonalViews))
        End If
        If (rights And SPRights.ManageRoles) = SPRights.ManageRoles Then
            sPBasePermission = (sPBasePermission Or SPUtility.GetEquivalentBasePermission(SPRights.ManageRoles))
        End If
        If (rights And SPRights.ManageSubWebs) = SPRights.ManageSubWebs Then
            sPBasePermission = (sPBasePermission Or SPUtility.GetEquivalentBasePermission(SPRights.ManageSubWebs))
        End If
        If (rights And SPRights.ManageWeb) = SPRights.ManageWeb Then
            sPBasePermission = (sPBasePermission Or SPUtility.GetEquivalentBasePermission(SPRights.ManageWeb))
        End If
        If (rights And SPRights.OpenWeb) = SPRights.OpenWeb Then
            sPBasePermission = (sPBasePermission Or SPUtility.GetEquivalentBasePermission(SPRights.OpenWeb))
        End If
        If (rights And SPRights.UpdatePersonalWebParts) = SPRights.UpdatePersonalWebParts Then
            sPBasePermission = (sPBasePermission Or SPUtility.GetEquivalentBasePermission(SPRights.UpdatePersonalWebParts))
        End If
        If (rights And SPRights.ViewListItems) = SPRights.ViewListItems Then
            sPBasePermission = (sPBasePermission Or SPUtility.GetEquivalentBasePermission(SPRights.ViewListItems))
        End If
        If (rights And SPRights.ViewPages) = SPRights.ViewPages Then
            sPBasePermission = (sPBasePermission Or SPUtility.GetEquivalentBasePermission(SPRights.ViewPages))
        End If
        If (rights And SPRights.ViewUsageData) = SPRights.ViewUsageData Then
            sPBasePermission = (sPBasePermission Or SPUtility.GetEquivalentBasePermission(SPRights.ViewUsageData))
        End If
        ' A rights value that matches none of the tested flags returns EmptyMask.
        Return sPBasePermission
    End Function

    ''' <summary>
    '''     Gets the equivalent base permission for the given <see cref="T:Pelvera.SharePoint.Remoting.SPRights" />.
    ''' </summary>
    ''' <param name="rights">The <see cref="T:Pelvera.SharePoint.Remoting.SPRights" /> to be checked.</param>
    ''' <returns>
    '''     The <see cref="T:Pelvera.SharePoint.Remoting.SPBasePermission" /> that is equivalent to the given <see cref="T:Pelvera.SharePoint.Remoting.SPRights" />.
    ''' </returns>
    Public Shared Function GetEquivalentBasePermission(rights As SPRights) As SPBasePermission
        ' Expects exactly one flag. Every test compares with "=", so a combined value such as
        ' OpenWeb Or ViewPages matches nothing and returns EmptyMask.
        Dim sPBasePermission As SPBasePermission = SPBasePermission.EmptyMask
        ' Both of these rights leave the result at EmptyMask. They are tested first, but they
        ' could not match any of the later tests anyway.
        If rights = SPRights.ManageListPermissions Then
            sPBasePermission = SPBasePermission.EmptyMask
        ElseIf rights = SPRights.CreatePersonalGroups Then
            sPBasePermission = SPBasePermission.EmptyMask
        End If
        If rights = SPRights.OpenWeb Then
            ' OpenWeb brings four base permissions, so ConvertRightsToBasePermission can widen one
            ' right into several.
            sPBasePermission = (sPBasePermission Or ((SPBasePermission.Open Or SPBasePermission.ViewFormPages) Or SPBasePermission.UseClientIntegration) Or SPBasePermission.UseRemoteAPIs)
        End If
        If rights = SPRights.ViewListItems Then
            ' Viewing list items also grants opening items, viewing versions and creating alerts.
            sPBasePermission = (sPBasePermission Or (((SPBasePermission.ViewListItems Or SPBasePermission.OpenItems) Or SPBasePermission.ViewVersions) Or SPBasePermission.CreateAlerts))
        End If
        If rights = SPRights.ViewPages Then
            ' UseClientIntegration and UseRemoteAPIs come from both OpenWeb and ViewPages, and OR
            ' merges the duplicates.
            sPBasePermission = (sPBasePermission Or ((SPBasePermission.ViewPages Or SPBasePermission.UseClientIntegration) Or SPBasePermission.UseRemoteAPIs))
        End If
        If rights = SPRights.ManageRoles Then
            ' ManageRoles is the only right that yields ManagePermissions and
            ' EnumeratePermissions.
            sPBasePermission = (sPBasePermission Or (SPBasePermission.ManagePermissions Or SPBasePermission.EnumeratePermissions))
        End If
        If rights = SPRights.ManageLists Then
            ' ApproveItems comes only with ManageLists.
            sPBasePermission = (sPBasePermission Or (SPBasePermission.ApproveItems Or SPBasePermission.ManageLists))
        End If
        If rights = SPRights.ManageWeb Then
            sPBasePermission = (sPBasePermission Or (SPBasePermission.ManageWeb Or SPBasePermission.ManageAlerts))
        End If
        If rights = SPRights.DeleteListItems Then
            ' Deleting items also grants deleting versions.
            sPBasePermission = (sPBasePermission Or (SPBasePermission.DeleteListItems Or SPBasePermission.DeleteVersions))
        End If
        If rights = SPRights.EditListItems Then
            ' Editing items also grants editing one's own user info.
            sPBasePermission = (sPBasePermission Or (SPBasePermission.EditListItems Or SPBasePermission.EditMyUserInfo))
        End If
        If rights = SPRights.AddAndCustomizePages Then
            ' From here on each right maps to the base permission of the same name, one to one.
            sPBasePermission = (sPBasePermission Or SPBasePermission.AddAndCustomizePages)
        End If
        If rights = SPRights.AddDelPrivateWebParts Then
            sPBasePermission = (sPBasePermission Or SPBasePermission.AddDelPrivateWebParts)
        End If
        If rights = SPRights.AddListItems Then
            sPBasePermission = (sPBasePermission Or SPBasePermission.AddListItems)
        End If
        If rights = SPRights.ApplyStyleSheets Then
            sPBasePermission = (sPBasePermission Or SPBasePermission.ApplyStyleSheets)
        End If
        If rights = SPRights.ApplyThemeAndBorder Then
            sPBasePermission = (sPBasePermission Or SPBasePermission.ApplyThemeAndBorder)
        End If
        If rights = SPRights.BrowseDirectories Then
            sPBasePermission = (sPBasePermission Or SPBasePermission.BrowseDirectories)
        End If
        If rights = SPRights.BrowseUserInfo Then
            sPBasePermission = (sPBasePermission Or SPBasePermission.BrowseUserInfo)
        End If
        If rights = SPRights.CancelCheckOut Then
            sPBasePermission = (sPBasePermission Or SPBasePermission.CancelCheckOut)
        End If
        If rights = SPRights.CreateSSCSite Then
            sPBasePermission = (sPBasePermission Or SPBasePermission.CreateSSCSite)
        End If
        If rights = SPRights.ManagePersonalViews Then
            sPBasePermission = (sPBasePermission Or SPBasePermission.ManagePersonalViews)
        End If
        If rights = SPRights.ManageSubWebs Then
            sPBasePermission = (sPBasePermission Or SPBasePermission.ManageSubWebs)
        End If
        If rights = SPRights.UpdatePersonalWebParts Then
            sPBasePermission = (sPBasePermission Or SPBasePermission.UpdatePersonalWebParts)
        End If
        If rights = SPRights.ViewUsageData Then
            sPBasePermission = (sPBasePermission Or SPBasePermission.ViewUsageData)
        End If
        ' Since the tests do not overlap for a single flag, at most one branch adds to the result.
        Return sPBasePermission
    End Function

    ''' <summary>
    '''     Converts the given <see cref="T:Pelvera.SharePoint.Remoting.SPBasePermission" /> to its string equivalent.
    ''' </summary>
    ''' <param name="permissions">The <see cref="T:Pelvera.SharePoint.Remoting.SPBasePermission" /> to be converted.</param>
    ''' <param name="hidden">Specifies whether the hidden permission string values are to be included.</param>
    ''' <returns>
    '''     A comma separated string of the permissions contained in the given mask.
    ''' </returns>
    Public Shared Function ConvertToString(permissions As SPBasePermissionsComplete, Optional hidden As Boolean = False) As String
        ' The StringBuilder filled here is never read. The returned text is built in str.
        Dim stringBuilder As StringBuilder = New StringBuilder()
        stringBuilder.AppendFormat(",{0}", "FullMask")
        Dim str As String = String.Empty
        ' An exact zero mask returns "EmptyMask" with no trailing comma to trim.
        If permissions = SPBasePermissionsComplete.EmptyMask Then
            str = "EmptyMask"
            Return str
        End If
        ' FullMask is tested before FullMaskComplete, so any mask holding all FullMask bits is
        ' reported as "FullMask" even when it holds more.
        If (permissions And SPBasePermissionsComplete.FullMask) = SPBasePermissionsComplete.FullMask Then
            str &= "FullMask"
            Return str
        End If
        If (permissions And SPBasePermissionsComplete.FullMaskComplete) = SPBasePermissionsComplete.FullMaskComplete Then
            str &= "FullMaskComplete"
            Return str
        End If
        ' Each flag present adds its name followed by a comma, in this fixed order and not in bit
        ' order. ViewPages plus Open gives "Open,ViewPages,".
        If (permissions And SPBasePermissionsComplete.AddAndCustomizePages) = SPBasePermissionsComplete.AddAndCustomizePages Then
            str &= "AddAndCustomizePages,"
        End If
        If (permissions And SPBasePermissionsComplete.AddDelPrivateWebParts) = SPBasePermissionsComplete.AddDelPrivateWebParts Then
            str &= "AddDelPrivateWebParts,"
        End If
        If (permissions And SPBasePermissionsComplete.AddListItems) = SPBasePermissionsComplete.AddListItems Then
            str &= "AddListItems,"
        End If
        If (permissions And SPBasePermissionsComplete.ApplyStyleSheets) = SPBasePermissionsComplete.ApplyStyleSheets Then
            str &= "ApplyStyleSheets,"
        End If
        If (permissions And SPBasePermissionsComplete.ApplyThemeAndBorder) = SPBasePermissionsComplete.ApplyThemeAndBorder Then
            str &= "ApplyThemeAndBorder,"
        End If
        If (permissions And SPBasePermissionsComplete.ApproveItems) = SPBasePermissionsComplete.ApproveItems Then
            str &= "ApproveItems,"
        End If
        If (permissions And SPBasePermissionsComplete.BrowseDirectories) = SPBasePermissionsComplete.BrowseDirectories Then
            str &= "BrowseDirectories,"
        End If
        If (permissions And SPBasePermissionsComplete.BrowseUserInfo) = SPBasePermissionsComplete.BrowseUserInfo Then
            str &= "BrowseUserInfo,"
        End If
        ' The flag CancelCheckOut is written as "CancelCheckout", which is the spelling
        ' ParsePermissionLevel accepts, so the name converts back.
        If (permissions And SPBasePermissionsComplete.CancelCheckOut) = SPBasePermissionsComplete.CancelCheckOut Then
            str &= "CancelCheckout,"
        End If
        If (permissions And SPBasePermissionsComplete.CreateAlerts) = SPBasePermissionsComplete.CreateAlerts Then
            str &= "CreateAlerts,"
        End If
        If (permissions And SPBasePermissionsComplete.CreateGroups) = SPBasePermissionsComplete.CreateGroups Then
            str &= "CreateGroups,"
        End If
        If (permissions And SPBasePermissionsComplete.CreateSSCSite) = SPBasePermissionsComplete.CreateSSCSite Then
            str &= "CreateSSCSite,"
        End If
        If (permissions And SPBasePermissionsComplete.DeleteListItems) = SPBasePermissionsComplete.DeleteListItems Then
            str &= "DeleteListItems,"
        End If
        If (permissions And SPBasePermissionsComplete.DeleteVersions) = SPBasePermissionsComplete.DeleteVersions Then
            str &= "DeleteVersions,"
        End If
        If (permissions And SPBasePermissionsComplete.EditListItems) = SPBasePermissionsComplete.EditListItems Then
            str &= "EditListItems,"
        End If
        If (permissions And SPBasePermissionsComplete.EditMyUserInfo) = SPBasePermissionsComplete.EditMyUserInfo Then
            str &= "EditMyUserInfo,"
        End If
        If (permissions And SPBasePermissionsComplete.EnumeratePermissions) = SPBasePermissionsComplete.EnumeratePermissions Then
            str &= "EnumeratePermissions,"
        End If
        If (permissions And SPBasePermissionsComplete.ManageAlerts) = SPBasePermissionsComplete.ManageAlerts Then
            str &= "ManageAlerts,"
        End If
        If (permissions And SPBasePermissionsComplete.ManageLists) = SPBasePermissionsComplete.ManageLists Then
            str &= "ManageLists,"
        End If
        If (permissions And SPBasePermissionsComplete.ManagePermissions) = SPBasePermissionsComplete.ManagePermissions Then
            str &= "ManagePermissions,"
        End If
        If (permissions And SPBasePermissionsComplete.ManagePersonalViews) = SPBasePermissionsComplete.ManagePersonalViews Then
            str &= "ManagePersonalViews,"
        End If
        If (permissions And SPBasePermissionsComplete.ManageSubWebs) = SPBasePermissionsComplete.ManageSubWebs Then
            str &= "ManageSubWebs,"
        End If
        If (permissions And SPBasePermissionsComplete.ManageWeb) = SPBasePermissionsComplete.ManageWeb Then
            str &= "ManageWeb,"
        End If
        If (permissions And SPBasePermissionsComplete.Open) = SPBasePermissionsComplete.Open Then
            str &= "Open,"
        End If
        If (permissions And SPBasePermissionsComplete.OpenItems) = SPBasePermissionsComplete.OpenItems Then
            str &= "OpenItems,"
        End If
        If (permissions And SPBasePermissionsComplete.UpdatePersonalWebParts) = SPBasePermissionsComplete.UpdatePersonalWebParts Then
            str &= "UpdatePersonalWebParts,"
        End If
        If (permissions And SPBasePermissionsComplete.UseClientIntegration) = SPBasePermissionsComplete.UseClientIntegration Then
            str &= "UseClientIntegration,"
        End If
        If (permissions And SPBasePermissionsComplete.UseRemoteAPIs) = SPBasePermissionsComplete.UseRemoteAPIs Then
            str &= "UseRemoteAPIs,"
        End If
        If (permissions And SPBasePermissionsComplete.ViewFormPages) = SPBasePermissionsComplete.ViewFormPages Then
            str &= "ViewFormPages,"
        End If
        If (permissions And SPBasePermissionsComplete.ViewListItems) = SPBasePermissionsComplete.ViewListItems Then
            str &= "ViewListItems,"
        End If
        If (permissions And SPBasePermissionsComplete.ViewPages) = SPBasePermissionsComplete.ViewPages Then
            str &= "ViewPages,"
        End If
        If (permissions And SPBasePermissionsComplete.ViewUsageData) = SPBasePermissionsComplete.ViewUsageData Then
            str &= "ViewUsageData,"
        End If
        If (permissions And SPBasePermissionsComplete.ViewVersions) = SPBasePermissionsComplete.ViewVersions Then
            str &= "ViewVersions,"
        End If
        ' Hidden flags are listed only on request. Without hidden, a mask holding only hidden
        ' flags yields an empty string.
        If hidden Then
            If (permissions And SPBasePermissionsComplete.HiddenEnumeratePermission1) = SPBasePermissionsComplete.HiddenEnumeratePermission1 Then
                str &= "HiddenEnumeratePermission1,"
            End If
            If (permissions And SPBasePermissionsComplete.HiddenEnumeratePermission2) = SPBasePermissionsComplete.HiddenEnumeratePermission2 Then
                str &= "HiddenEnumeratePermission2,"
            End If
            If (permissions And SPBasePermissionsComplete.HiddenEnumeratePermission3) = SPBasePermissionsComplete.HiddenEnumeratePermission3 Then
                str &= "HiddenEnumeratePermission3,"
            End If
            If (permissions And SPBasePermissionsComplete.HiddenEnumeratePermission4) = SPBasePermissionsComplete.HiddenEnumeratePermission4 Then
                str &= "HiddenEnumeratePermission4,"
            End If
            If (permissions And SPBasePermissionsComplete.HiddenEnumeratePermission5) = SPBasePermissionsComplete.HiddenEnumeratePermission5 Then
                str &= "HiddenEnumeratePermission5,"
            End If
            If (permissions And SPBasePermissionsComplete.HiddenEnumeratePermission6) = SPBasePermissionsComplete.HiddenEnumeratePermission6 Then
                str &= "HiddenEnumeratePermission6,"
            End If
            If (permissions And SPBasePermissionsComplete.HiddenEnumeratePermission7) = SPBasePermissionsComplete.HiddenEnumeratePermission7 Then
                str &= "HiddenEnumeratePermission7,"
            End If
            If (permissions And SPBasePermissionsComplete.HiddenEnumeratePermission8) = SPBasePermissionsComplete.HiddenEnumeratePermission8 Then
                str &= "HiddenEnumeratePermission8,"
            End If
            If (permissions And SPBasePermissionsComplete.HiddenEnumeratePermission9) = SPBasePermissionsComplete.HiddenEnumeratePermission9 Then
                str &= "HiddenEnumeratePermission9,"
            End If
            If (permissions And SPBasePermissionsComplete.HiddenEnumeratePermission10) = SPBasePermissionsComplete.HiddenEnumeratePermission10 Then
                str &= "HiddenEnumeratePermission10,"
            End If
            If (permissions And SPBasePermissionsComplete.HiddenEnumeratePermission11) = SPBasePermissionsComplete.HiddenEnumeratePermission11 Then
                str &= "HiddenEnumeratePermission11,"
            End If
            If (permissions And SPBasePermissionsComplete.HiddenEnumeratePermission12) = SPBasePermissionsComplete.HiddenEnumeratePermission12 Then
                str &= "HiddenEnumeratePermission12,"
            End If
            If (permissions And SPBasePermissionsComplete.HiddenEnumeratePermission13) = SPBasePermissionsComplete.HiddenEnumeratePermission13 Then
                str &= "HiddenEnumeratePermission13,"
            End If
            If (permissions And SPBasePermissionsComplete.HiddenEnumeratePermission14) = SPBasePermissionsComplete.HiddenEnumeratePermission14 Then
                str &= "HiddenEnumeratePermission14,"
            End If
            If (permissions And SPBasePermissionsComplete.HiddenEnumeratePermission15) = SPBasePermissionsComplete.HiddenEnumeratePermission15 Then
                str &= "HiddenEnumeratePermission15,"
            End If
            If (permissions And SPBasePermissionsComplete.HiddenEnumeratePermission16) = SPBasePermissionsComplete.HiddenEnumeratePermission16 Then
                str &= "HiddenEnumeratePermission16,"
            End If
            If (permissions And SPBasePermissionsComplete.HiddenEnumeratePermission17) = SPBasePermissionsComplete.HiddenEnumeratePermission17 Then
                str &= "HiddenEnumeratePermission17,"
            End If
            If (permissions And SPBasePermissionsComplete.HiddenEnumeratePermission18) = SPBasePermissionsComplete.HiddenEnumeratePermission18 Then
                str &= "HiddenEnumeratePermission18,"
            End If
            If (permissions And SPBasePermissionsComplete.HiddenEnumeratePermission19) = SPBasePermissionsComplete.HiddenEnumeratePermission19 Then
                str &= "HiddenEnumeratePermission19,"
            End If
            If (permissions And SPBasePermissionsComplete.HiddenEnumeratePermission20) = SPBasePermissionsComplete.HiddenEnumeratePermission20 Then
                str &= "HiddenEnumeratePermission20,"
            End If
            If (permissions And SPBasePermissionsComplete.HiddenEnumeratePermission21) = SPBasePermissionsComplete.HiddenEnumeratePermission21 Then
                str &= "HiddenEnumeratePermission21,"
            End If
            If (permissions And SPBasePermissionsComplete.HiddenManageLists) = SPBasePermissionsComplete.HiddenManageLists Then
                str &= "HiddenManageLists,"
            End If
            If (permissions And SPBasePermissionsComplete.HiddenOpen1) = SPBasePermissionsComplete.HiddenOpen1 Then
                str &= "HiddenOpen1,"
            End If
            If (permissions And SPBasePermissionsComplete.HiddenOpen2) = SPBasePermissionsComplete.HiddenOpen2 Then
                str &= "HiddenOpen2,"
            End If
            If (permissions And SPBasePermissionsComplete.HiddenOpen3) = SPBasePermissionsComplete.HiddenOpen3 Then
                str &= "HiddenOpen3,"
            End If
            If (permissions And SPBasePermissionsComplete.HiddenUseClientIntegration1) = SPBasePermissionsComplete.HiddenUseClientIntegration1 Then
                str &= "HiddenUseClientIntegration1,"
            End If
            If (permissions And SPBasePermissionsComplete.HiddenUseClientIntegration2) = SPBasePermissionsComplete.HiddenUseClientIntegration2 Then
                str &= "HiddenUseClientIntegration2,"
            End If
            If (permissions And SPBasePermissionsComplete.HiddenUseClientIntegration3) = SPBasePermissionsComplete.HiddenUseClientIntegration3 Then
                str &= "HiddenUseClientIntegration3,"
            End If
            If (permissions And SPBasePermissionsComplete.HiddenUseClientIntegration4) = SPBasePermissionsComplete.HiddenUseClientIntegration4 Then
                str &= "HiddenUseClientIntegration4,"
            End If
            If (permissions And SPBasePermissionsComplete.HiddenUseClientIntegration5) = SPBasePermissionsComplete.HiddenUseClientIntegration5 Then
                str &= "HiddenUseClientIntegration5,"
            End If
        End If
        ' Copying all characters except the last drops the trailing comma: "Open,ViewPages,"
        ' becomes "Open,ViewPages". For an empty str the loop runs from 0 to -2, never runs, and
        ' gives "".
        Dim str1 As String = String.Empty
        For num As Integer = 0 To str.Length - 2
            str1 &= str(num)
        Next
        Return str1
    End Function

    ''' <summary>
    '''     Converts a <see cref="T:Pelvera.SharePoint.Remoting.PortalRight" /> to its string equivalent.
    ''' </summary>
    ''' <param name="rights">The Portal Right to be converted.</param>
    ''' <returns>A string containing a list of the right/rights.</returns>
    Public Shared Function ConvertPortalRightToString(rights As PortalRight) As String
        Dim str As String = String.Empty
        ' A zero value returns "EmptyMask", and any value holding all FullMask bits returns
        ' "FullMask" alone. Both early returns skip the comma trimming.
        If rights = PortalRight.EmptyMask Then
            str = "EmptyMask"
            Return str
        End If
        If (rights And PortalRight.FullMask) = PortalRight.FullMask Then
            str &= "FullMask"
            Return str
        End If
        ' Each held right adds a comma-terminated label in this order. Some labels differ from the
        ' enum member names, such as "CreateArea" for CreateCategory and "Search" for UseSearch,
        ' so text consumers must match the labels as written.
        If (rights And PortalRight.ViewArea) = PortalRight.ViewArea Then
            str &= "ViewArea,"
        End If
        If (rights And PortalRight.ViewPages) = PortalRight.ViewPages Then
            str &= "ViewPages,"
        End If
        If (rights And PortalRight.AddAndCustomizePages) = PortalRight.AddAndCustomizePages Then
            str &= "AddAndCustomizePages,"
        End If
        If (rights And PortalRight.AddDelPrivateWebParts) = PortalRight.AddDelPrivateWebParts Then
            str &= "AddDelPrivateWebParts,"
        End If
        If (rights And PortalRight.AddListItems) = PortalRight.AddListItems Then
            str &= "AddListItems,"
        End If
        If (rights And PortalRight.ApplyStyleSheets) = PortalRight.ApplyStyleSheets Then
            str &= "ApplyStyleSheets,"
        End If
        If (rights And PortalRight.BrowseDirectories) = PortalRight.BrowseDirectories Then
            str &= "BrowseDirectories,"
        End If
        If (rights And PortalRight.CancelCheckout) = PortalRight.CancelCheckout Then
            str &= "CancelCheckout,"
        End If
        If (rights And PortalRight.CreateSSCSite) = PortalRight.CreateSSCSite Then
            str &= "CreateSSCSite,"
        End If
        If (rights And PortalRight.DeleteListItems) = PortalRight.DeleteListItems Then
            str &= "DeleteListItems,"
        End If
        If (rights And PortalRight.EditListItems) = PortalRight.EditListItems Then
            str &= "EditListItems,"
        End If
        If (rights And PortalRight.ManagePersonalViews) = PortalRight.ManagePersonalViews Then
            str &= "ManagePersonalViews,"
        End If
        If (rights And PortalRight.UpdatePersonalWebParts) = PortalRight.UpdatePersonalWebParts Then
            str &= "UpdatePersonalWebParts,"
        End If
        If (rights And PortalRight.CreateCategory) = PortalRight.CreateCategory Then
            str &= "CreateArea,"
        End If
        If (rights And PortalRight.ManageCategory) = PortalRight.ManageCategory Then
            str &= "ManageArea,"
        End If
        If (rights And PortalRight.CreatePersonalSite) = PortalRight.CreatePersonalSite Then
            str &= "CreatePersonlaSite,"
        End If
        If (rights And PortalRight.ManageAudiences) = PortalRight.ManageAudiences Then
            str &= "ManageAudiences,"
        End If
        If (rights And PortalRight.ManagePeople) = PortalRight.ManagePeople Then
            str &= "ManagePeople,"
        End If
        If (rights And PortalRight.ManageSearchIndexing) = PortalRight.ManageSearchIndexing Then
            str &= "ManagerSearch,"
        End If
        If (rights And PortalRight.ManageSite) = PortalRight.ManageSite Then
            str &= "ManageSite,"
        End If
        If (rights And PortalRight.UseSearch) = PortalRight.UseSearch Then
            str &= "Search,"
        End If
        If (rights And PortalRight.ManageCategorySecurity) = PortalRight.ManageCategorySecurity Then
            str &= "ManageCategorySecurity,"
        End If
        ' Drops the final character, which is the trailing comma. No right held gives an empty
        ' string.
        Dim str1 As String = String.Empty
        For num As Integer = 0 To str.Length - 2
            str1 &= str(num)
        Next
        Return str1
    End Function

    ''' <summary>
    ''' Instance method with no EmptyMask case. A zero value passes every containment test as false
    ''' and returns an empty string.
    ''' </summary>
    Private Function ConvertSitePermissionsToString(permissions As SitePermissions) As String
        Dim str As String = String.Empty
        ' Unlike the other converters, FullMask here needs exact equality, so a value with extra
        ' bits is listed flag by flag.
        If permissions = SitePermissions.FullMask Then
            str = "FullMask"
            Return str
        End If
        If (permissions And SitePermissions.AddAndCustomizePages) = SitePermissions.AddAndCustomizePages Then
            str &= "AddAndCustomizePages,"
        End If
        If (permissions And SitePermissions.AddDelPrivateWebParts) = SitePermissions.AddDelPrivateWebParts Then
            str &= "AddDelPrivateWebParts,"
        End If
        If (permissions And SitePermissions.ApplyStyleSheets) = SitePermissions.ApplyStyleSheets Then
            str &= "ApplyStyleSheets,"
        End If
        If (permissions And SitePermissions.ApplyThemeAndBorder) = SitePermissions.ApplyThemeAndBorder Then
            str &= "ApplyThemeAndBorder,"
        End If
        If (permissions And SitePermissions.BrowseDirectories) = SitePermissions.BrowseDirectories Then
            str &= "BrowseDirectories,"
        End If
        If (permissions And SitePermissions.BrowseUserInfo) = SitePermissions.BrowseUserInfo Then
            str &= "BrowseUserInfo,"
        End If
        If (permissions And SitePermissions.CreateGroups) = SitePermissions.CreateGroups Then
            str &= "CreateGroups,"
        End If
        If (permissions And SitePermissions.CreateSSCSite) = SitePermissions.CreateSSCSite Then
            str &= "CreateSSCSite,"
        End If
        If (permissions And SitePermissions.EditMyUserInfo) = SitePermissions.EditMyUserInfo Then
            str &= "EditMyUserInfo,"
        End If
        If (permissions And SitePermissions.EnumeratePermissions) = SitePermissions.EnumeratePermissions Then
            str &= "EnumeratePermissions,"
        End If
        If (permissions And SitePermissions.ManageAlerts) = SitePermissions.ManageAlerts Then
            str &= "ManageAlerts,"
        End If
        If (permissions And SitePermissions.ManagePermissions) = SitePermissions.ManagePermissions Then
            str &= "ManagePermissions,"
        End If
        If (permissions And SitePermissions.ManageSubWebs) = SitePermissions.ManageSubWebs Then
            str &= "ManageSubWebs,"
        End If
        If (permissions And SitePermissions.ManageWeb) = SitePermissions.ManageWeb Then
            str &= "ManageWeb,"
        End If
        ' This label is written in lower case as "open", unlike the "Open" used by
        ' ConvertToString.
        If (permissions And SitePermissions.open) = SitePermissions.open Then
            str &= "open,"
        End If
        If (permissions And SitePermissions.UpdatePersonalWebParts) = SitePermissions.UpdatePersonalWebParts Then
            str &= "UpdatePersonalWebParts,"
        End If
        If (permissions And SitePermissions.UseClientIntegration) = SitePermissions.UseClientIntegration Then
            str &= "UseClientIntegration,"
        End If
        If (permissions And SitePermissions.UseRemoteAPIs) = SitePermissions.UseRemoteAPIs Then
            str &= "UseRemoteAPIs,"
        End If
        If (permissions And SitePermissions.ViewPages) = SitePermissions.ViewPages Then
            str &= "ViewPages,"
        End If
        If (permissions And SitePermissions.ViewUsageData) = SitePermissions.ViewUsageData Then
            str &= "ViewUsageData,"
        End If
        ' Drops the trailing comma, as the other converters do.
        Dim str1 As String = String.Empty
        For num As Integer = 0 To str.Length - 2
            str1 &= str(num)
        Next
        Return str1
    End Function

    ''' <summary>
    '''     Converts a string separated by commas to its equivalent <see cref="SPBasePermissionsComplete"/>.
    ''' </summary>
    ''' <param name="permissions">The string containing base permissions to be converted.</param>
    ''' <param name="hidden">Specifies whether hidden permissions should be converted.</param>
    ''' <returns>The equivalent <see cref="SPBasePermissionsComplete"/>.</returns>
    Public Shared Function ConvertToULong(permissions As String, Optional hidden As Boolean = False) As ULong

        ' Starts from an empty mask and ORs in each parsed name, so the order of names and
        ' repeated names do not change the result.
        Dim permission As SPBasePermissionsComplete = SPBasePermissionsComplete.EmptyMask
        Try
            ' Split the string separated by commas into its constituent permissions
            Dim str As String() = Split(permissions, ",")


            ' Names are not trimmed after the split, so "Open, ViewPages" yields " ViewPages" with
            ' a leading space. That piece matches no name and contributes 0.
            Dim num As Integer = 0
            Do While num <= str.Length - 1
                ' Each piece is parsed on its own. "Open,ViewPages" gives Open Or ViewPages, and
                ' an unknown piece adds 0 without an error.
                permission = CType(CULng(permission) Or SPUtility.ParsePermissionLevel(str(num), hidden), SPBasePermissionsComplete)
                num += 1
            Loop
        Catch exception As Exception
            ' Any exception discards the partly built mask, so the caller gets 0 rather than a
            ' partial set.
            permission = SPBasePermissionsComplete.EmptyMask
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPUtility", "ConvertToULong", exception.Message)
        End Try
        ' Pairs with ConvertToString: passing the same hidden flag to both gives back the original
        ' mask, except that a mask reported as "FullMask" comes back as FullMask only.
        Return CULng(permission)
    End Function

    ''' <summary>
    '''     Parses a permission level to get the equivalent <see cref="SPBasePermissionsComplete"/> or zero if the given permission level doesn't match a valid <see cref="SPBasePermissionsComplete"/>.
    ''' </summary>
    ''' <param name="permission">The permission level to be parsed.</param>
    ''' <param name="Hidden">Specifies whether hidden roles should be parsed.</param>
    ''' <returns>The equivalent base permission or <see cref="SPBasePermissionsComplete.EmptyMask"/>.</returns>
    Public Shared Function ParsePermissionLevel(permission As String, Optional Hidden As Boolean = False) As ULong
        ' Each call matches a single name and returns its value, or 0 when the name is unknown.
        Dim permission1 As SPBasePermissionsComplete = SPBasePermissionsComplete.EmptyMask
        ' Check which permission level it is
        If permission = "AddAndCustomizePages" Then
            permission1 = (permission1 Or SPBasePermissionsComplete.AddAndCustomizePages)
        ElseIf permission = "AddDelPrivateWebParts" Then
            permission1 = (permission1 Or SPBasePermissionsComplete.AddDelPrivateWebParts)
        ElseIf permission = "AddListItems" Then
            permission1 = (permission1 Or SPBasePermissionsComplete.AddListItems)
        ElseIf permission = "ApplyStyleSheets" Then
            permission1 = (permission1 Or SPBasePermissionsComplete.ApplyStyleSheets)
        ElseIf permission = "ApplyThemeAndBorder" Then
            permission1 = (permission1 Or SPBasePermissionsComplete.ApplyThemeAndBorder)
        ElseIf permission = "ApproveItems" Then
            permission1 = (permission1 Or SPBasePermissionsComplete.ApproveItems)
        ElseIf permission = "BrowseDirectories" Then
            permission1 = (permission1 Or SPBasePermissionsComplete.BrowseDirectories)
        ElseIf permission = "BrowseUserInfo" Then
            permission1 = (permission1 Or SPBasePermissionsComplete.BrowseUserInfo)
        ElseIf permission = "CancelCheckout" Then
            permission1 = (permission1 Or SPBasePermissionsComplete.CancelCheckOut)
        ElseIf permission = "CreateAlerts" Then
            permission1 = (permission1 Or SPBasePermissionsComplete.CreateAlerts)
        ElseIf permission = "CreateGroups" Then
            permission1 = (permission1 Or SPBasePermissionsComplete.CreateGroups)
        ElseIf permission = "CreateSSCSite" Then
            permission1 = (permission1 Or SPBasePermissionsComplete.CreateSSCSite)
        ElseIf permission = "DeleteListItems" Then
            permission1 = (permission1 Or SPBasePermissionsComplete.DeleteListItems)
        ElseIf permission = "DeleteVersions" Then
            permission1 = (permission1 Or SPBasePermissionsComplete.DeleteVersions)
        ElseIf permission = "EditListItems" Then
            permission1 = (permission1 Or SPBasePermissionsComplete.EditListItems)
        ElseIf permission = "EditMyUserInfo" Then
            permission1 = (permission1 Or SPBasePermissionsComplete.EditMyUserInfo)
        ElseIf permission = "EmptyMask" Then
            ' "EmptyMask" is accepted but ORs in zero, so it cannot be told apart from an
            ' unrecognised name.
            permission1 = (permission1 Or SPBasePermissionsComplete.EmptyMask)
        ElseIf permission = "EnumeratePermissions" Then
            permission1 = (permission1 Or SPBasePermissionsComplete.EnumeratePermissions)
        ElseIf permission = "FullMask" Then
            ' "FullMask" and "FullMaskComplete" return their whole composite masks, so one token
            ' can set many bits.
            permission1 = (permission1 Or SPBasePermissionsComplete.FullMask)
        ElseIf permission = "FullMaskComplete" Then
            permission1 = (permission1 Or SPBasePermissionsComplete.FullMaskComplete)
        ElseIf permission = "ManageAlerts" Then
            permission1 = (permission1 Or SPBasePermissionsComplete.ManageAlerts)
        ElseIf permission = "ManageLists" Then
            permission1 = (permission1 Or SPBasePermissionsComplete.ManageLists)
        ElseIf permission = "ManagePermissions" Then
            permission1 = (permission1 Or SPBasePermissionsComplete.ManagePermissions)
        ElseIf permission = "ManagePersonalViews" Then
            permission1 = (permission1 Or SPBasePermissionsComplete.ManagePersonalViews)
        ElseIf permission = "ManageSubWebs" Then
            permission1 = (permission1 Or SPBasePermissionsComplete.ManageSubWebs)
        ElseIf permission = "ManageWeb" Then
            permission1 = (permission1 Or SPBasePermissionsComplete.ManageWeb)
        ElseIf permission = "Open" Then
            permission1 = (permission1 Or SPBasePermissionsComplete.Open)
        ElseIf permission = "OpenItems" Then
            permission1 = (permission1 Or SPBasePermissionsComplete.OpenItems)
        ElseIf permission = "UpdatePersonalWebParts" Then
            permission1 = (permission1 Or SPBasePermissionsComplete.UpdatePersonalWebParts)
        ElseIf permission = "UseClientIntegration" Then
            permission1 = (permission1 Or SPBasePermissionsComplete.UseClientIntegration)
        ElseIf permission = "UseRemoteAPIs" Then
            permission1 = (permission1 Or SPBasePermissionsComplete.UseRemoteAPIs)
        ElseIf permission = "ViewFormPages" Then
            permission1 = (permission1 Or SPBasePermissionsComplete.ViewFormPages)
        ElseIf permission = "ViewListItems" Then
            permission1 = (permission1 Or SPBasePermissionsComplete.ViewListItems)
        ElseIf permission = "ViewPages" Then
            permission1 = (permission1 Or SPBasePermissionsComplete.ViewPages)
        ElseIf permission = "ViewUsageData" Then
            permission1 = (permission1 Or SPBasePermissionsComplete.ViewUsageData)
        ElseIf permission = "ViewVersions" Then
            permission1 = (permission1 Or SPBasePermissionsComplete.ViewVersions)
        ElseIf (Hidden) Then
            If permission = "HiddenEnumeratePermission1" Then
                permission1 = (permission1 Or SPBasePermissionsComplete.HiddenEnumeratePermission1)
            ElseIf permission = "HiddenEnumeratePermission2" Then
                permission1 = (permission1 Or SPBasePermissionsComplete.HiddenEnumeratePermission2)
            ElseIf permission = "HiddenEnumeratePermission3" Then
                permission1 = (permission1 Or SPBasePermissionsComplete.HiddenEnumeratePermission3)
            ElseIf permission = "HiddenEnumeratePermission4" Then
                permission1 = (permission1 Or SPBasePermissionsComplete.HiddenEnumeratePermission4)
            ElseIf permission = "HiddenEnumeratePermission5" Then
                permission1 = (permission1 Or SPBasePermissionsComplete.HiddenEnumeratePermission5)
            ElseIf permission = "HiddenEnumeratePermission6" Then
                permission1 = (permission1 Or SPBasePermissionsComplete.HiddenEnumeratePermission6)
            ElseIf permission = "HiddenEnumeratePermission7" Then
                permission1 = (permission1 Or SPBasePermissionsComplete.HiddenEnumeratePermission7)
            ElseIf permission = "HiddenEnumeratePermission8" Then
                permission1 = (permission1 Or SPBasePermissionsComplete.HiddenEnumeratePermission8)
            ElseIf permission = "HiddenEnumeratePermission9" Then
                permission1 = (permission1 Or SPBasePermissionsComplete.HiddenEnumeratePermission9)
            ElseIf permission = "HiddenEnumeratePermission10" Then
                permission1 = (permission1 Or SPBasePermissionsComplete.HiddenEnumeratePermission10)
            ElseIf permission = "HiddenEnumeratePermission11" Then
                permission1 = (permission1 Or SPBasePermissionsComplete.HiddenEnumeratePermission11)
            ElseIf permission = "HiddenEnumeratePermission12" Then
                permission1 = (permission1 Or SPBasePermissionsComplete.HiddenEnumeratePermission12)
            ElseIf permission = "HiddenEnumeratePermission13" Then
                permission1 = (permission1 Or SPBasePermissionsComplete.HiddenEnumeratePermission13)
            ElseIf permission = "HiddenEnumeratePermission14" Then
                permission1 = (permission1 Or SPBasePermissionsComplete.HiddenEnumeratePermission14)
            ElseIf permission = "HiddenEnumeratePermission15" Then
                permission1 = (permission1 Or SPBasePermissionsComplete.HiddenEnumeratePermission15)
            ElseIf permission = "HiddenEnumeratePermission16" Then
                permission1 = (permission1 Or SPBasePermissionsComplete.HiddenEnumeratePermission16)
            ElseIf permission = "HiddenEnumeratePermission17" Then
                permission1 = (permission1 Or SPBasePermissionsComplete.HiddenEnumeratePermission17)
            ElseIf permission = "HiddenEnumeratePermission18" Then
                permission1 = (permission1 Or SPBasePermissionsComplete.HiddenEnumeratePermission18)
            ElseIf permission = "HiddenEnumeratePermission19" Then
                permission1 = (permission1 Or SPBasePermissionsComplete.HiddenEnumeratePermission19)
            ElseIf permission = "HiddenEnumeratePermission20" Then
                permission1 = (permission1 Or SPBasePermissionsComplete.HiddenEnumeratePermission20)
            ElseIf permission = "HiddenEnumeratePermission21" Then
                permission1 = (permission1 Or SPBasePermissionsComplete.HiddenEnumeratePermission21)
            ElseIf permission = "HiddenEnumeratePermission15" Then
                permission1 = (permission1 Or SPBasePermissionsComplete.HiddenEnumeratePermission15)
            ElseIf permission = "HiddenEnumeratePermission16" Then
                permission1 = (permission1 Or SPBasePermissionsComplete.HiddenEnumeratePermission16)
            ElseIf permission = "HiddenEnumeratePermission17" Then
                permission1 = (permission1 Or SPBasePermissionsComplete.HiddenEnumeratePermission17)
            ElseIf permission = "HiddenManageLists" Then
                permission1 = (permission1 Or SPBasePermissionsComplete.HiddenManageLists)
            ElseIf permission = "HiddenOpen1" Then
                permission1 = (permission1 Or SPBasePermissionsComplete.HiddenOpen1)
            ElseIf permission = "HiddenOpen2" Then
                permission1 = (permission1 Or SPBasePermissionsComplete.HiddenOpen2)
            ElseIf permission = "HiddenOpen3" Then
                permission1 = (permission1 Or SPBasePermissionsComplete.HiddenOpen3)
            ElseIf permission = "HiddenUseClientIntegration1" Then
                permission1 = (permission1 Or SPBasePermissionsComplete.HiddenUseClientIntegration1)
            ElseIf permission = "HiddenUseClientIntegration2" Then
                permission1 = (permission1 Or SPBasePermissionsComplete.HiddenUseClientIntegration2)
            ElseIf permission = "HiddenUseClientIntegration3" Then
                permission1 = (permission1 Or SPBasePermissionsComplete.HiddenUseClientIntegration3)
            ElseIf permission = "HiddenUseClientIntegration4" Then
                permission1 = (permission1 Or SPBasePermissionsComplete.HiddenUseClientIntegration4)
            ElseIf permission = "HiddenUseClientIntegration5" Then
                permission1 = (permission1 Or SPBasePermissionsComplete.HiddenUseClientIntegration5)
            End If
        End If
        ' The value is returned as ULong so that ConvertToULong can OR results together without
        ' converting the enum at each step.
        Return CULng(permission1)
    End Function

End Class

End Namespace
