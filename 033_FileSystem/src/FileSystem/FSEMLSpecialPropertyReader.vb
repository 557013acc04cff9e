' Reads a MIME mail file from disk and exposes its headers, address lists and attachment names as
' cached string properties. The constructor decodes the whole file and calls ParseMessage, which
' walks the header blocks into a System.Net.Mail.MailMessage. The parameterless GetHeaderValue
' then copies headers, address lists and attachment data into private fields and disposes the
' message, so the properties read only those fields afterwards. ParseMessageAttachments handles
' header parsing and part skipping, recursing through ReadMailmessage once per MIME part and
' recording named parts as attachments with no content. ParseRemainingmessage then builds To, CC,
' From, ReplyTo and Subject from the raw header strings when the message has none. Nearly every
' step catches and logs its own exceptions, so a malformed file gives a reader with some fields
' left Nothing instead of a thrown error.
Imports System.IO
Imports System.Net.Mail
Imports System.Text
Imports Pelvera.Windows.Application.Logging
Imports System.Text.RegularExpressions
Imports System.Net.Mime


Namespace FileSystem
Friend Class FSEMLSpecialPropertyReader : Implements IDisposable
    ''' <summary>
    ''' Working container for the parse. The constructor fills it, copies everything out and
    ''' disposes it, so it is never read after construction finishes.
    ''' </summary>
    Private _mailMessage As MailMessage = New MailMessage
    Private _fromAddress As String
    Private _fromDisplayName As String
    Private _fromHost As String
    Private _fromUser As String
    Private _subject As String
    Private _sender As String
    Private _replyToAddress As String
    Private _replyToDisplayName As String
    Private _replyToHost As String
    Private _replyToUser As String
    Private _body As String
    ''' <summary>
    ''' Each list field below holds one entry per non-empty address part, with My.VbCr after every
    ''' entry (for example "a" My.VbCr "b" My.VbCr for two users). A field stays Nothing when no
    ''' entry qualifies.
    ''' </summary>
    Private _sendToDisplayNames As String
    Private _sendToAddressCollection As String
    Private _sendToHosts As String
    Private _sendToUsers As String
    Private _bccDisplayNames As String
    Private _bccAddresses As String
    Private _bccHosts As String
    Private _bccUsers As String
    Private _CCDisplayNames As String
    Private _CCAddresses As String
    Private _CCHosts As String
    Private _CCUsers As String
    ''' <summary>
    ''' Holds the line most recently read from the message. ReadHeaderValue sets it, and both the
    ''' parse loop and Isvalidheadervalue read it, so they must run right after each read.
    ''' </summary>
    Private _headerValue As String = String.Empty
    ''' <summary>
    ''' Kept across recursive ParseMessageAttachments calls. A part whose content type has no
    ''' boundary reuses the one found earlier, and an empty value means no further parts are read.
    ''' </summary>
    Private _multipartBoundry As String = String.Empty

    Private AttachCount As Integer
    Private AttachNames As String
    Private AttachIds As String
    ''' <summary>
    ''' The counts are stored as strings, and the Integer properties convert them on read. A count
    ''' that was never assigned is Nothing and converts to 0.
    ''' </summary>
    Private _attachmentCount As String
    Private _headerCount As Integer

    Private _contentClass As String
    Private _returnPath As String
    Private _recieved As String
    Private _date As String
    Private _messageId As String
    Private _mimeVersion As String
    Private _threadIndex As String
    Private _hasAttchment As String
    Private _xMimeOle As String
    Private _xUnsent As String
    Private _priority As String
    Private _bccCount As String
    Private _sendToCount As String
    Private _ccCount As String

    ''' <summary>
    ''' A missing or unreadable file, or any parse failure that escapes, is logged here and not
    ''' rethrown. The instance still exists, with the affected fields left Nothing.
    ''' </summary>
    Public Sub New(Filename As String)
        Try
            ' FileShare.ReadWrite lets the file be read while another process holds it open for
            ' writing.
            Dim fileStream As FileStream = New FileStream(Filename, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            Dim buffer As Byte() = New Byte(fileStream.Length) {}
            fileStream.Read(buffer, 0, fileStream.Length)
            fileStream.Dispose()
            ' The bytes are decoded as UTF-8, so non-ASCII header text reaches the parser as
            ' characters. ParseMessage must fill the header collection before the
            ' parameterless GetHeaderValue copies it out and disposes the message.
            ParseMessage(New StringReader(New String(Encoding.UTF8.GetChars(buffer))))
            GetHeaderValue()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.eml, My.logLine, My.execpLine + ex.Message)
        End Try
    End Sub

#Region " Level 1 properties "
    Public ReadOnly Property FromAddress As String
        Get
            Return _fromAddress
        End Get
    End Property
    Public ReadOnly Property FromDisplayName As String
        Get
            Return _fromDisplayName
        End Get
    End Property
    Public ReadOnly Property FromHost As String
        Get
            Return _fromHost
        End Get
    End Property
    Public ReadOnly Property FromUser As String
        Get
            Return _fromUser
        End Get
    End Property
    ''' <summary>
    ''' The setter changes only the cached field. The parsed message is already disposed by then.
    ''' </summary>
    Public Property Subject As String
        Get
            Return _subject
        End Get
        Set(value As String)
            _subject = value
        End Set
    End Property
    Public ReadOnly Property ReplyToAddress As String
        Get
            Return _replyToAddress
        End Get
    End Property
    Public ReadOnly Property ReplyToDisplayName As String
        Get
            Return _replyToDisplayName
        End Get
    End Property
    Public ReadOnly Property ReplyToHost As String
        Get
            Return _replyToHost
        End Get
    End Property
    Public ReadOnly Property ReplyToUser As String
        Get
            Return _replyToUser
        End Get
    End Property
    Public Property Body As String
        Get
            Return _body
        End Get
        Set(value As String)

        End Set
    End Property

    ''' <summary>
    ''' Converts the string count. For example, "3" reads as 3, and an unset count reads as 0.
    ''' </summary>
    Public ReadOnly Property SendToCount As Integer
        Get
            Return _sendToCount
        End Get
    End Property
    Public ReadOnly Property SendToDisplayNames As String
        Get
            Return _sendToDisplayNames
        End Get
    End Property
    Public ReadOnly Property SendToAddresses As String
        Get
            Return _sendToAddressCollection
        End Get
    End Property
    Public ReadOnly Property SendToHosts As String
        Get
            Return _sendToHosts
        End Get
    End Property
    Public ReadOnly Property SendToUsers As String
        Get
            Return _sendToUsers
        End Get
    End Property
    Public ReadOnly Property BccCount As Integer
        Get
            Return _bccCount
        End Get
    End Property
    Public ReadOnly Property BccDisplayNames As String
        Get
            Return _bccDisplayNames
        End Get
    End Property
    Public ReadOnly Property BccAddresses As String
        Get
            Return _bccAddresses
        End Get
    End Property
    Public ReadOnly Property BccHosts As String
        Get
            Return _bccHosts
        End Get
    End Property
    Public ReadOnly Property BccUsers As String
        Get
            Return _bccUsers
        End Get
    End Property
    Public ReadOnly Property CCCount As Integer
        Get
            Return _ccCount
        End Get
    End Property
    Public ReadOnly Property CCDisplayNames As String
        Get
            Return _CCDisplayNames
        End Get
    End Property
    Public ReadOnly Property CCAddresses As String
        Get
            Return _CCAddresses
        End Get
    End Property
    Public ReadOnly Property CCHosts As String
        Get
            Return _CCHosts
        End Get
    End Property
    Public ReadOnly Property CCUsers As String
        Get
            Return _CCUsers
        End Get
    End Property
#End Region

#Region " Level 2 Properties "
    Public ReadOnly Property AttachmentCount As Integer
        Get
            Return _attachmentCount
        End Get
    End Property
    Public ReadOnly Property AttachmentNames As String
        Get
            Return AttachNames
        End Get
    End Property
    Public ReadOnly Property AttachmentIds As String
        Get
            Return AttachIds
        End Get
    End Property

    ''' <summary>
    ''' Appends to AttachNames through the AttachmentNames property, which returns that same field,
    ''' so the result is cumulative. With attachments named a and b on a fresh instance, the result
    ''' is "a" My.VbCr "b" My.VbCr.
    ''' </summary>
    Private Function GetAttachmentNames() As String
        Try
            For count As Integer = 0 To _mailMessage.Attachments.Count - 1
                AttachNames = AttachmentNames & _mailMessage.Attachments(count).Name &
                             My.VbCr
            Next count
            Return AttachmentNames

        Catch ex As Exception
            ' Rethrows with only the message text. GetHeaderValue's attachment block catches and
            ' logs it.
            Throw New Exception(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Builds one line per attachment: name, My.x0020, content id, then My.VbCr. It accumulates
    ''' through AttachmentIds into AttachIds in the same way as GetAttachmentNames.
    ''' </summary>
    Private Function GetAttachmentIds() As String
        Try
            For count As Integer = 0 To _mailMessage.Attachments.Count - 1
                AttachIds = AttachmentIds & _mailMessage.Attachments(count).Name &
                            My.x0020 & _mailMessage.Attachments(count).ContentId & My.VbCr
            Next count
            Return AttachmentIds
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function
    Public ReadOnly Property HeadersCount As Integer
        Get
            Return _headerCount
        End Get
    End Property
    Public ReadOnly Property ContentClass As String
        Get
            Return _contentClass
        End Get
    End Property
    Public ReadOnly Property Returnpath As String
        Get
            Return _returnPath
        End Get
    End Property
    Public ReadOnly Property Received As String
        Get
            Return _recieved
        End Get
    End Property
    Public ReadOnly Property [Date] As String
        Get
            Return _date
        End Get
    End Property
    Public ReadOnly Property MessageID As String
        Get
            Return _messageId
        End Get
    End Property

    Public ReadOnly Property MimieVersion As String
        Get
            Return _mimeVersion
        End Get
    End Property

    Public ReadOnly Property ThreadIndex As String
        Get
            Return _threadIndex
        End Get
    End Property

    Public ReadOnly Property HasAttachment As String
        Get
            Return _hasAttchment
        End Get
    End Property

    Public ReadOnly Property Xmimeole As String
        Get
            Return _xMimeOle
        End Get
    End Property

    Public ReadOnly Property Xunsent As String
        Get
            Return _xUnsent
        End Get
    End Property

    Public ReadOnly Property Priority As String
        Get
            Return _priority
        End Get
    End Property
#End Region

    ''' <summary>
    ''' The function name doubles as the result variable and starts as Nothing. Concatenating onto
    ''' Nothing yields just the new text, so no entries gives Nothing. If an exception occurs
    ''' mid-loop, it is logged and the entries gathered so far are returned.
    ''' </summary>
    Private Function GetSendToAddresseCollection() As String
        Try
            GetSendToAddresseCollection = Nothing
            For counter As Integer = 0 To _mailMessage.To.Count - 1
                If Not String.IsNullOrEmpty(_mailMessage.To(counter).Address) Then
                    GetSendToAddresseCollection = GetSendToAddresseCollection + _mailMessage.To(counter).Address + My.VbCr
                End If
            Next counter
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.eml, My.sendtoaddrs + ex.Message)
        End Try
        Return GetSendToAddresseCollection
    End Function
    Private Function GetSendToHosts() As String
        Try
            GetSendToHosts = Nothing
            For counter As Integer = 0 To _mailMessage.To.Count - 1
                If Not String.IsNullOrEmpty(_mailMessage.To(counter).Host) Then
                    GetSendToHosts = GetSendToHosts + _mailMessage.To(counter).Host + My.VbCr
                End If
            Next counter
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.eml, My.sendtohst + ex.Message)
        End Try
        Return GetSendToHosts
    End Function
    Private Function GetSendToUsers() As String
        Try
            GetSendToUsers = Nothing
            For counter As Integer = 0 To _mailMessage.To.Count - 1
                If Not String.IsNullOrEmpty(_mailMessage.To(counter).User) Then
                    GetSendToUsers = GetSendToUsers + _mailMessage.To(counter).User + My.VbCr
                End If
            Next counter
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.eml, My.sendtouser + ex.Message)
        End Try
        Return GetSendToUsers
    End Function
    ''' <summary>
    ''' Same accumulation as the other To helpers, but kept in a local variable; recipients without
    ''' a display name are skipped.
    ''' </summary>
    Private Function GetSendToDisplayNames() As String
        Dim sendToDisplayName As String = Nothing
        Try
            For counter As Integer = 0 To _mailMessage.To.Count - 1
                If Not String.IsNullOrEmpty(_mailMessage.To(counter).DisplayName) Then
                    sendToDisplayName = sendToDisplayName + _mailMessage.To(counter).DisplayName + My.VbCr
                End If
            Next counter
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.eml, My.sendtodsply + ex.Message)
        End Try
        Return sendToDisplayName
    End Function
    ''' <summary>
    ''' Appends directly into _CCDisplayNames. GetHeaderValue ignores the returned value and relies
    ''' on the field. Calling it a second time would append the names again.
    ''' </summary>
    Private Function GetCcDisplayNames() As String
        Dim ccDisplayNames As String = Nothing
        Try
            For counter As Integer = 0 To _mailMessage.CC.Count - 1
                If Not String.IsNullOrEmpty(_mailMessage.CC(counter).DisplayName) Then
                    _CCDisplayNames = _CCDisplayNames + _mailMessage.CC(counter).DisplayName + My.VbCr
                End If
            Next counter
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.eml, My.cc, My.ccdsplynme + ex.Message)
        End Try
        Return ccDisplayNames
    End Function
    Private Function GetCcAddressCollection() As String
        Dim ccAddressCollection As String = Nothing
        Try
            For counter As Integer = 0 To _mailMessage.CC.Count - 1
                If Not String.IsNullOrEmpty(_mailMessage.CC(counter).Address) Then
                    _CCAddresses = _CCAddresses + _mailMessage.CC(counter).Address + My.VbCr
                End If
            Next counter
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.eml, My.addrsscollectn, My.ccadd + ex.Message)
        End Try
        Return ccAddressCollection
    End Function
    Private Function GetCcHosts() As String
        Dim ccHosts As String = String.Empty
        Try
            For counter As Integer = 0 To _mailMessage.CC.Count - 1
                If Not String.IsNullOrEmpty(_mailMessage.CC(counter).Host) Then
                    _CCHosts = _CCHosts + _mailMessage.CC(counter).Host + My.VbCr
                End If
            Next counter
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.eml, My.cchstid, My.cchst + ex.Message)
        End Try
        Return ccHosts
    End Function
    ''' <summary>
    ''' Builds _CCUsers through the CCUsers property, which returns that field, and returns the
    ''' accumulated field.
    ''' </summary>
    Private Function GetCcUsers() As String
        Try
            For counter As Integer = 0 To _mailMessage.CC.Count - 1
                If Not String.IsNullOrEmpty(_mailMessage.CC(counter).User) Then
                    _CCUsers = CCUsers + _mailMessage.CC(counter).User + My.VbCr
                End If
            Next counter
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.eml, My.ccusr, My.ccusrtxt + ex.Message)
        End Try
        Return CCUsers
    End Function
    ''' <summary>
    ''' Like the CC helpers, the four BCC helpers write their lists straight into the _bcc fields,
    ''' and GetHeaderValue discards what they return.
    ''' </summary>
    Private Function GetBccAddressCollection() As String
        Dim bccAddressCollection As String = String.Empty
        Try
            For counter As Integer = 0 To _mailMessage.Bcc.Count - 1
                If Not String.IsNullOrEmpty(_mailMessage.Bcc(counter).Address) Then
                    _bccAddresses = _bccAddresses + _mailMessage.Bcc(counter).Address + My.VbCr
                End If
            Next counter
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.eml, My.addrsscollectn, My.ccadd + ex.Message)
        End Try
        Return bccAddressCollection
    End Function
    Private Function GetBccHosts() As String
        Dim bccHosts As String = String.Empty
        Try
            For counter As Integer = 0 To _mailMessage.Bcc.Count - 1
                If Not String.IsNullOrEmpty(_mailMessage.Bcc(counter).Host) Then
                    _bccHosts = _bccHosts + _mailMessage.Bcc(counter).Host + My.VbCr
                End If
            Next counter
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.eml, My.bcchst, My.bcchttxt + ex.Message)
        End Try
        Return bccHosts
    End Function
    Private Function GetBccUsers() As String
        Dim bccUsers As String = String.Empty
        Try
            For counter As Integer = 0 To _mailMessage.Bcc.Count - 1
                If Not String.IsNullOrEmpty(_mailMessage.Bcc(counter).User) Then
                    _bccUsers = _bccUsers + _mailMessage.Bcc(counter).User +
                                My.VbCr
                End If
            Next counter
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.eml, My.bccusrid, My.bccusrtxt + ex.Message)
        End Try
        Return bccUsers
    End Function
    Private Function GetBccDisplayNames() As String
        Dim bccDisplayNames As String = String.Empty
        Try
            For counter As Integer = 0 To _mailMessage.Bcc.Count - 1
                If Not String.IsNullOrEmpty(_mailMessage.Bcc(counter).DisplayName) Then
                    _bccDisplayNames = _bccDisplayNames + _mailMessage.Bcc(counter).DisplayName + My.VbCr
                End If
            Next counter
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.eml, My.bccusrid, My.bccusrtxt + ex.Message)
        End Try
        Return bccDisplayNames
    End Function

    ''' <summary>
    ''' Order matters here. ParseMessageAttachments stores the top-level headers as plain strings
    ''' first, and ParseRemainingmessage then turns those strings into typed addresses and the
    ''' subject.
    ''' </summary>
    Private Sub ParseMessage(mimeMail As StringReader)
        Try
            ParseMessageAttachments(mimeMail)
            ParseRemainingmessage(mimeMail)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.eml, My.getsndfunct,
                                            My.parsemsg + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' True when the last line read contains My.hdrDelimiter. If no line has been stored, Contains
    ''' throws, the exception is logged, and the function falls through to its default False.
    ''' </summary>
    Public Function Isvalidheadervalue() As Boolean
        Try
            If _headerValue.Contains(My.hdrDelimiter) = False Then
                Return False
            End If
            Return True

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.eml, My.validhview, My.validhdr + ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Each field is filled in its own Try, so a bad CC header does not stop To, From, ReplyTo or
    ''' Subject from being set.
    ''' </summary>
    Private Sub ParseRemainingmessage(mimeMail As StringReader)
        Try
            ' Only runs when the CC collection is still empty. The raw header is split on every
            ' comma outside quotes, and pieces that fail ValidateEmail are dropped without logging.
            If (((_mailMessage.CC.Count = 0)) AndAlso
                Not String.IsNullOrEmpty(_mailMessage.Headers(My.obsoleteKeyCc))) Then
                ' The split uses only commas followed by an even number of double quotes, which
                ' keeps quoted display names whole. For "B, A" <x>, y, the first comma has one
                ' quote after it and is kept, while the second has none and splits, giving two
                ' pieces.
                Dim ccAddresses As String() =
                        Regex.Split(_mailMessage.Headers(My.obsoleteKeyCc), ",(?=(?:[^""]*""[^""]*"")*[^""]*$)")
                For count As Integer = 0 To (ccAddresses.Length - 1)
                    If (ValidateEmail(ccAddresses(count))) Then
                        Dim ccMailAddress As System.Net.Mail.MailAddress =
                                New System.Net.Mail.MailAddress(ccAddresses(count))
                        _mailMessage.CC.Add(ccMailAddress)
                    End If
                Next count
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.eml, My.parserset, My.tocc + ex.Message)
        End Try
        Try
            ' Same rule as CC: this runs only when To is still empty, splits outside quotes, and
            ' drops pieces that fail ValidateEmail without logging them.
            If (_mailMessage.To.Count = 0 AndAlso
                Not String.IsNullOrEmpty(_mailMessage.Headers(My.obsoleteKeyTo))) Then
                Dim toAddresses As String() =
                        Regex.Split(_mailMessage.Headers(My.obsoleteKeyTo), ",(?=(?:[^""]*""[^""]*"")*[^""]*$)")
                For count As Integer = 0 To (toAddresses.Length - 1)
                    If (ValidateEmail(toAddresses(count))) Then
                        Dim toMailAddress As System.Net.Mail.MailAddress =
                                New System.Net.Mail.MailAddress(toAddresses(count))
                        _mailMessage.To.Add(toMailAddress)
                    End If
                Next count
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.eml, My.parserset, My.tolist + ex.Message)
        End Try
        Try
            ' The whole header value must pass ValidateEmail as a single address. It is not split,
            ' so a header listing several senders leaves From as Nothing.
            If (_mailMessage.From Is Nothing AndAlso
                Not String.IsNullOrEmpty(_mailMessage.Headers(My.obsoleteKeyFrom))) Then
                If (ValidateEmail(_mailMessage.Headers(My.obsoleteKeyFrom))) Then
                    _mailMessage.From =
                        New System.Net.Mail.MailAddress(_mailMessage.Headers(My.obsoleteKeyFrom).ToString())
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.eml, My.parserset, My.fromm + ex.Message)
        End Try
        Try
            If (_mailMessage.ReplyTo Is Nothing AndAlso
                Not String.IsNullOrEmpty(_mailMessage.Headers(My.obsoleteKeyReplyTo))) Then
                If (ValidateEmail(_mailMessage.Headers(My.obsoleteKeyReplyTo))) Then
                    _mailMessage.ReplyTo =
                        New System.Net.Mail.MailAddress(_mailMessage.Headers(My.obsoleteKeyReplyTo).ToString())
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.eml, My.parserset, My.rpto + ex.Message)
        End Try
        Try
            If (String.IsNullOrEmpty(_mailMessage.Subject)) Then
                ' A case-insensitive key lookup; a missing header gives String.Empty as the
                ' subject.
                _mailMessage.Subject = GetHeaderValue(_mailMessage.Headers, My.obsoleteKeySubject)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.eml, My.parserset, My.subjt + ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Reads one header block, up to a blank line or the end of input, into _mailMessage.Headers.
    ''' It then uses the block's content type to either skip to the next boundary and recurse, or
    ''' record a named part as an attachment and recurse. Each MIME part adds one level of
    ''' recursion.
    ''' </summary>
    Private Sub ParseMessageAttachments(mimeMail As StringReader)
        Try
            Dim remaingMessage As MailMessage = New MailMessage()
            Dim contentType As ContentType = New ContentType()
            Dim previousKey As String = String.Empty

            ' ReadLine returns Nothing at the end of input and an empty string on the blank line
            ' after a header block; either one ends the loop. ReadHeaderValue also stores the line
            ' in _headerValue for the checks below.
            While ((Not String.IsNullOrEmpty(ReadHeaderValue(mimeMail.ReadLine))))
                ' A line matching My.intnTab continues the previous header. It is appended to that
                ' header's stored value after My.hdrLineSep, with leading tabs and spaces removed.
                If System.Text.RegularExpressions.Regex.IsMatch(_headerValue, My.intnTab) Then
                    _mailMessage.Headers(previousKey) = (GetHeaderValue(_mailMessage.Headers, previousKey)) +
                                                        My.hdrLineSep + _headerValue.TrimStart(New Char() {ControlChars.Tab, " "c})
                ElseIf (Isvalidheadervalue() = True) Then
                    ' Keys are lowercased before storing, so later lookups by key must use
                    ' lowercase names.
                    Dim headerKey As String = _headerValue.Substring(0, _headerValue.IndexOf(":"c)).ToLower()
                    ' A header with nothing after the colon is not stored, but previousKey still
                    ' moves to it, so continuation lines start a fresh value under that key.
                    If _headerValue.Substring(_headerValue.IndexOf(":"c) + 1).TrimStart(New Char() {" "c}).Length > 0 Then
                        If _headerValue.Substring(_headerValue.IndexOf(":"c) + 1).
                            TrimStart(New Char() {" "c}).Contains(My.dblquote) = False Then
                            _mailMessage.Headers(headerKey) =
                                _headerValue.Substring(_headerValue.IndexOf(":"c) + 1).TrimStart(
                                    New Char() {" "c})
                        Else
                            ' Every My.dblquote in the value is kept, so quoted parameters and
                            ' display names stay intact.
                            _mailMessage.Headers(headerKey) =
                                _headerValue.Substring(_headerValue.IndexOf(":"c) + 1).TrimStart(
                                    New Char() {" "c})
                        End If

                    End If
                    previousKey = headerKey
                Else
                    ' A line that is neither a continuation nor a header ends this block's parsing
                    ' entirely, without reaching the content-type handling.
                    Exit Sub
                End If
            End While
            ' Without a content-type header there is no part structure to follow, and parsing
            ' stops here.
            If (ContentTypeExists(_mailMessage.Headers.Keys) = False) Then
                Exit Sub
            End If
            ' previousKey is empty only when no header line was read in this call, and then the
            ' content-type handling below is skipped.
            If Not String.IsNullOrEmpty(previousKey) Then
                If Not String.IsNullOrEmpty(_mailMessage.Headers(My.contentType)) Then
                    contentType = New ContentType(_mailMessage.Headers(My.contentType))
                    If Not contentType.Boundary Is Nothing Then
                        ' Keeps the text after the first "." in the boundary. "abc.def" becomes
                        ' "def", while "abc" has no dot, so IndexOf gives -1, the start index
                        ' becomes 0, and the whole boundary is kept.
                        _multipartBoundry =
                        contentType.Boundary.Substring(contentType.Boundary.IndexOf("."c) + 1).TrimStart(
                        New Char() {" "c})
                    End If
                Else
                    ' An empty content-type value skips ahead with whatever boundary was found
                    ' earlier.
                    ReadMailmessage(_multipartBoundry, mimeMail)
                End If
            End If

            ' Without a content-type header value, contentType is still the default ContentType
            ' created above, and its media type falls to Case Else.
            Select Case contentType.MediaType
                Case My.mltpart, My.txtplain, My.textmlid
                    ' These media types are treated as body text, not attachments: their lines are
                    ' skipped up to the next boundary and the next header block is parsed.
                    ReadMailmessage(_multipartBoundry, mimeMail)

                Case My.txthtml, My.thwapChrText
                    Dim mailBody As Byte() = Nothing
                    If (contentType.Name Is Nothing) Then
                        ReadMailmessage(_multipartBoundry, mimeMail)
                    Else
                        ' For a part whose content type carries a name, lines are skipped until
                        ' one contains the boundary; the body text is not kept. At end of input,
                        ' ReadLine gives Nothing and TrimEnd throws, and the outer Catch logs it
                        ' and ends the parse.
                        Do
                        Loop While Not ReadHeaderValue(mimeMail.ReadLine).TrimEnd().Contains(_multipartBoundry)
                        ' The attachment gets an empty stream, so only its name and content type
                        ' (and content id, if set) are recorded.
                        Dim mailAttachment As Attachment = New Attachment(New MemoryStream, contentType)
                        _mailMessage.Attachments.Add(mailAttachment)
                        contentType.Name = Nothing
                        ' Replaces the stored content type with a default one. A following header
                        ' block with no content type of its own is then read as an unnamed part
                        ' instead of repeating this name.
                        _mailMessage.Headers(My.contentType) = New ContentType().ToString()
                        ParseMessageAttachments(mimeMail)
                    End If
                Case Else
                    If contentType.Name Is Nothing Then
                        ReadMailmessage(_multipartBoundry, mimeMail)
                    Else
                        Do
                        Loop While Not ReadHeaderValue(mimeMail.ReadLine).TrimEnd().Contains(_multipartBoundry)
                        Dim mailAttachment As Attachment = New Attachment(New MemoryStream, contentType)
                        _mailMessage.Attachments.Add(mailAttachment)
                        contentType.Name = Nothing
                        _mailMessage.Headers(My.contentType) = New ContentType().ToString()
                        ParseMessageAttachments(mimeMail)
                    End If
            End Select
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.eml, My.parseEml, My.cntttype + ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' The match is ordinal and case-sensitive against the lowercased stored keys, so it succeeds
    ''' only if My.contentType is itself lowercase. An exception during enumeration is logged and
    ''' yields False.
    ''' </summary>
    Public Function ContentTypeExists(headerKeys As System.Collections.Specialized.NameObjectCollectionBase.KeysCollection) As Boolean
        Try
            For Each headerKey As String In headerKeys
                If String.Equals(headerKey, My.contentType) Then
                    Return True
                End If
            Next
            Return False
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.eml, My.cnttypexst, My.cnttypechk + ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' With a known boundary, skips lines up to the next boundary line, then parses the header
    ''' block that follows. With an empty boundary there is no next part and nothing more is read.
    ''' </summary>
    Private Sub ReadMailmessage(multipartBoundary As String, mailMessageReader As StringReader)
        Try
            If (Not String.IsNullOrEmpty(multipartBoundary)) Then
                ' Contains also matches the closing delimiter line, which includes the boundary
                ' text.
                Do
                Loop While Not ReadHeaderValue(mailMessageReader.ReadLine).TrimEnd().Contains(multipartBoundary)
                ParseMessageAttachments(mailMessageReader)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.eml, My.readmsg, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' A linear scan comparing keys case-insensitively; it returns the value of the first match, or
    ''' String.Empty when no key matches or the scan fails.
    ''' </summary>
    Private Function GetHeaderValue(headerKeycollection As System.Collections.Specialized.NameValueCollection,
                            key As String) As String
        Try
            For Each headerKey As String In headerKeycollection.Keys
                If headerKey.Equals(key, StringComparison.InvariantCultureIgnoreCase) Then
                    Return headerKeycollection(headerKey)
                End If
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.eml, My.gethdrval, My.ghdragval + ex.Message)
        End Try
        Return String.Empty
    End Function
    ''' <summary>
    ''' Two checks: the My.expressions pattern must match, and then the MailAddress constructor must
    ''' accept the text. If the constructor throws, the result is False. An outer failure is logged,
    ''' and the function returns its default False.
    ''' </summary>
    Private Function ValidateEmail(mailAddress As String) As Boolean
        Try
            If (ValidateConstruct(mailAddress)) Then
                Try
                    Dim mail As System.Net.Mail.MailAddress = New System.Net.Mail.MailAddress(mailAddress)
                    Return True
                Catch formatEx As Exception
                    Return False
                End Try
            Else
                Return False
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.eml, My.validemil, My.vld_eml + ex.Message)
        End Try
    End Function


    ''' <summary>
    ''' Stores the line in _headerValue as a side effect and returns it, which lets the read happen
    ''' inside loop conditions.
    ''' </summary>
    Private Function ReadHeaderValue(headerValue As String) As String
        Try
            _headerValue = headerValue
            Return _headerValue
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Builds the Regex on every call. A Nothing address makes Match throw, which is logged and
    ''' gives the default False.
    ''' </summary>
    Private Function ValidateConstruct(mailAddress As String) As Boolean
        Try
            Dim emailValidator As System.Text.RegularExpressions.Regex =
                New System.Text.RegularExpressions.Regex(My.expressions)

            Dim match As System.Text.RegularExpressions.Match = emailValidator.Match(mailAddress)
            Return match.Success
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.eml, My.vldconstruct, My.validtecons + ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' The properties read only cached fields, so nothing in this class uses the message after
    ''' construction.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            _mailMessage.Dispose()
            _mailMessage.Dispose()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.eml, My.disposefunct, My.desposes + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs once at the end of the constructor, after ParseMessage. It copies every needed value
    ''' out of _mailMessage in separate Try blocks, so a failure in one group does not lose the
    ''' others, and then disposes the message.
    ''' </summary>
    Private Sub GetHeaderValue()
        If _mailMessage IsNot Nothing Then
            Try
                If _mailMessage.Headers IsNot Nothing Then
                    ' Headers.Get returns Nothing for a key that was never stored, so missing
                    ' headers leave their fields Nothing.
                    _headerCount = _mailMessage.Headers.Count
                    _contentClass = _mailMessage.Headers.Get(My.contentClass)
                    _returnPath = _mailMessage.Headers.Get(My.returnPath)
                    _recieved = _mailMessage.Headers.Get(My.received)
                    _date = _mailMessage.Headers.Get(My.dateKey)
                    _messageId = _mailMessage.Headers.Get(My.messageID)
                    _mimeVersion = _mailMessage.Headers.Get(My.mimeVersion)
                    _threadIndex = _mailMessage.Headers.Get(My.threadIndex)
                    _hasAttchment = _mailMessage.Headers.Get(My.hasAttch)
                    _xMimeOle = _mailMessage.Headers.Get(My.xMimeOle)
                    _xUnsent = _mailMessage.Headers.Get(My.xunsentKey)
                    _priority = _mailMessage.Headers.Get(My.priority)
                    ' Takes the subject after ParseRemainingmessage may already have filled it
                    ' from the raw header.
                    _subject = _mailMessage.Subject
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(My.eml, My.emlprtsdr, My.hdrval, ex.Message)
            End Try
            Try
                If _mailMessage.From IsNot Nothing Then
                    _fromAddress = _mailMessage.From.Address
                    _fromDisplayName = _mailMessage.From.DisplayName
                    _fromHost = _mailMessage.From.Host
                    _fromUser = _mailMessage.From.User
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(My.eml, My.emlprtsdr, My.frm, ex.Message)
            End Try
            Try
                If (_mailMessage.Bcc IsNot Nothing) Then
                    ' Count assignments go into the string fields; for example, 2 is stored as
                    ' "2".
                    _bccCount = _mailMessage.Bcc.Count
                End If
                If (_mailMessage.To IsNot Nothing) Then
                    _sendToCount = _mailMessage.To.Count

                End If
                If (_mailMessage.CC IsNot Nothing) Then
                    _ccCount = _mailMessage.CC.Count
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(My.eml, My.emlprtsdr, My.bcccount, ex.Message)
            End Try
            Try

                ' When no reply-to address was parsed, ReplyTo is Nothing and this access throws.
                ' The Catch logs it and leaves all four reply-to fields Nothing.
                _replyToAddress = _mailMessage.ReplyTo.Address
                _replyToDisplayName = _mailMessage.ReplyTo.DisplayName
                _replyToHost = _mailMessage.ReplyTo.Host
                _replyToUser = _mailMessage.ReplyTo.User

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(My.eml, My.emlprtsdr, My.ReplyTo, ex.Message)
            End Try
            Try
                ' These calls fill the _CC fields themselves; their return values are not used.
                GetCcAddressCollection()
                GetCcDisplayNames()
                GetCcHosts()
                GetCcUsers()
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(My.eml, My.emlprtsdr, My.CC, ex.Message)
            End Try

            Try


                GetBccAddressCollection()
                GetBccDisplayNames()
                GetBccHosts()
                GetBccUsers()

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(My.eml, My.emlprtsdr, My.Bcc, ex.Message)
            End Try
            Try
                ' Unlike the CC and BCC helpers, the To helpers return their lists and the results
                ' are assigned here.
                _sendToAddressCollection = GetSendToAddresseCollection()
                _sendToDisplayNames = GetSendToDisplayNames()
                _sendToHosts = GetSendToHosts()
                _sendToUsers = GetSendToUsers()
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(My.eml, My.emlprtsdr, My.SendTo, ex.Message)
            End Try
            Try
                ' Ids are built before names. Both accumulate into fields that are still Nothing
                ' at this point, so each list holds exactly one line per attachment.
                If (_mailMessage.Attachments IsNot Nothing) Then
                    _attachmentCount = _mailMessage.Attachments.Count
                    AttachIds = GetAttachmentIds()
                    AttachNames = GetAttachmentNames()
                End If

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(My.eml, My.emlprtsdr, My.Attachmnt, ex.Message)
            End Try
        End If
        ' Runs even when an earlier block failed, so the message is released before the
        ' constructor returns.
        _mailMessage.Dispose()
    End Sub

End Class
End Namespace
