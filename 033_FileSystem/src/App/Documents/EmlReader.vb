' Parses a saved e-mail message file into a MailMessage and exposes its headers, addresses and
' attachment names as plain string properties. The constructor reads the whole file, then
' ReadMimePart walks header lines into message.Headers and follows MIME boundaries part by part,
' calling itself once per following part and adding each named part as an empty attachment.
' ReadProperties then builds the To, CC, From, ReplyTo and Subject values from the raw headers,
' and GetProperties copies everything into backing fields before disposing message. The fields
' header and boundary are shared parser state: ReadLine writes header, which Isvalidheadervalue
' and the folding check read, and boundary carries over between nested part calls. Failures are
' logged through ErrorLog instead of being thrown to the caller.
Imports System.IO
Imports System.Text.RegularExpressions
Imports Pelvera.Windows.Application.Logging
Imports System.Net.Mail

Namespace App.Documents
''' <summary>
''' The properties only return backing fields; those fields are set during construction and nothing
''' reparses the file afterward.
''' </summary>
Friend Class EmlReader
    Implements IDisposable
    ' Variables declarations
    Private message As System.Net.Mail.MailMessage = New System.Net.Mail.MailMessage()
    ''' <summary>
    ''' Holds the last line handed to ReadLine. Isvalidheadervalue and the folding test in
    ''' ReadMimePart read this field instead of taking a parameter, so ReadLine must run first for
    ''' them to see the current line.
    ''' </summary>
    Dim header As String = String.Empty
    ''' <summary>
    ''' Set from the parsed content type's boundary and kept across nested ReadMimePart calls, so a
    ''' part without its own boundary is delimited by the last one seen; while it is empty,
    ''' SkipBodyPart reads nothing.
    ''' </summary>
    Dim boundary As String = String.Empty
    Private attachmentindex As Integer
    ''' <summary>
    ''' attachments stores the attachment count as text; AttachmentCount converts it back to
    ''' Integer, and a Nothing value converts to 0.
    ''' </summary>
    Private attachments, _attachmentnames, _attachmentids As String
    Private _headerscount As Integer
    Private _contentclass, _returnpath, _
    _received, dates, _messageID, _mimieversion, _threadindex, _hasattachment, _xmimeole, _xunsent, _priority As String

    Private _fromaddress, _fromdisplayname, _fromhost, _fromuser, _subject, replyto, _replytoaddress, _replytodisplayname, _replytohost, _replytouser, _body _
    As String
    ''' <summary>
    ''' The three count fields are strings too; SendToCount, BccCount and CCCount convert them back
    ''' to Integer, giving 0 when GetProperties never set them.
    ''' </summary>
    Private _sendtocount, _bcccount, _cccount, senttodisplaynames, _sendtoaddresses, _sendtohosts, _sendtousers As String
    Private _bccdisplaynames, _bccaddresses, _bcchosts, _bccusers As String

    Private _ccdisplaynames, _ccaddresses, _cchosts, _ccusers As String

    ''' <summary>
    ''' Reads the file, parses it into message and snapshots the results; any exception is logged
    ''' and the object is still created, with its properties unset.
    ''' </summary>
    Public Sub New(ByVal Filename As String)
        Try
            ' FileShare.ReadWrite lets the file be opened even while another process holds it open
            ' for writing.
            Dim filestream As New FileStream(Filename, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            ' VB array bounds are inclusive, so Length - 1 as the upper bound gives exactly Length
            ' bytes; an empty file gives an empty array and an empty string, so no headers are
            ' read.
            Dim byteArray(filestream.Length - 1) As Byte
            filestream.Read(byteArray, 0, filestream.Length)
            filestream.Dispose()
            Dim str As String
            ' The bytes are decoded as UTF-8, so non-ASCII header text is preserved.
            str = System.Text.Encoding.UTF8.GetChars(byteArray)
            ' Parsing must finish before GetProperties, because GetProperties copies from message
            ' and then disposes it.
            ExtractMailProperties(New StringReader(str))
            GetProperties()
        Catch ex As Exception
            ' Missing files, access errors and any other failure end up here; the constructor
            ' still returns normally.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText756(), StringTable.LookupText616(), StringTable.LookupText808() & ex.Message)
        End Try
    End Sub

#Region "geters setter body end"
    ''' <summary>
    ''' Like the other getters in this region, returns a value captured by GetProperties, not a live
    ''' read of message.
    ''' </summary>
    Public ReadOnly Property FromAddress() As String 'getting fromaddress
        Get
            Return _fromaddress
        End Get
    End Property

    Public ReadOnly Property FromDisplayName() As String 'getting fromdisplayname
        Get
            Return _fromdisplayname
        End Get
    End Property

    Public ReadOnly Property FromHost() As String 'getting fromhost
        Get
            Return _fromhost
        End Get
    End Property

    Public ReadOnly Property FromUser() As String  'getting fromuser
        Get
            Return _fromuser
        End Get

    End Property

    Public Property Subject() As String 'getting subject
        Get
            Return _subject
        End Get
        Set(ByVal value As String)

        End Set
    End Property

    Public ReadOnly Property ReplyToAddress() As String  ' getting replytoaddress
        Get
            Return _replytoaddress
        End Get
    End Property

    Public ReadOnly Property ReplyToDisplayName() As String ' getting replytodisplayname
        Get
            Return _replytodisplayname
        End Get
    End Property

    Public ReadOnly Property ReplyToHost() As String  'getting replytohost
        Get
            Return _replytohost
        End Get
    End Property

    Public ReadOnly Property ReplyToUser() As String  'getting replytouser
        Get
            Return _replytouser
        End Get
    End Property

    Public Property Body() As String  ' getting body
        Get
            Return _body
        End Get
        Set(ByVal value As String)
        End Set
    End Property
    ''' <summary>
    ''' Converts the string field implicitly; for three To recipients GetProperties stores "3" and
    ''' this returns 3.
    ''' </summary>
    Public ReadOnly Property SendToCount() As Integer
        Get
            Return _sendtocount
        End Get
    End Property
    Public ReadOnly Property SendToDisplayNames() As String
        Get
            Return senttodisplaynames
        End Get
    End Property
    Public ReadOnly Property SendToAddresses() As String
        Get
            Return _sendtoaddresses
        End Get
    End Property
    Public ReadOnly Property SendToHosts() As String
        Get
            Return _sendtohosts
        End Get
    End Property
    Public ReadOnly Property SendToUsers() As String
        Get
            Return _sendtousers
        End Get
    End Property
    Public ReadOnly Property BccCount() As Integer
        Get
            Return _bcccount
        End Get
    End Property

    Public ReadOnly Property BccDisplayNames() As String
        Get
            Return _bccdisplaynames
        End Get
    End Property

    Public ReadOnly Property BccAddresses() As String
        Get
            Return _bccaddresses
        End Get
    End Property

    Public ReadOnly Property BccHosts() As String
        Get
            Return _bcchosts
        End Get
    End Property

    Public ReadOnly Property BccUsers() As String
        Get
            Return _bccusers
        End Get
    End Property
    Public ReadOnly Property CCCount() As Integer
        Get
            Return _cccount
        End Get
    End Property
    Public ReadOnly Property CCDisplayNames() As String
        Get
            Return _ccdisplaynames
        End Get
    End Property

    Public ReadOnly Property CCAddresses() As String
        Get
            Return _ccaddresses
        End Get
    End Property

    Public ReadOnly Property CCHosts() As String
        Get
            Return _cchosts
        End Get
    End Property

    Public ReadOnly Property CCUsers() As String
        Get
            Return _ccusers
        End Get
    End Property

    Public ReadOnly Property AttachmentCount() As Integer ' getting attachmentcount
        Get
            Return attachments
        End Get
    End Property

    Public ReadOnly Property AttachmentNames() As String  'getting attachmentnames
        Get
            Return _attachmentnames
        End Get
    End Property

    Public ReadOnly Property AttachmentIds() As String  'getting attachmentids
        Get
            Return _attachmentids
        End Get
    End Property
#End Region
    ''' <summary>
    ''' Appends each attachment name plus the LookupText651 separator to whatever _attachmentnames
    ''' already holds, then returns that field. For attachments a.pdf and b.png starting from
    ''' Nothing, the result is a.pdf, separator, b.png, separator, with a separator after the last
    ''' name too.
    ''' </summary>
    Private Function GetAttachmentNames() As String
        Try
            For i = 0 To message.Attachments.Count - 1
                _attachmentnames = AttachmentNames & (message.Attachments(i).Name) & StringTable.LookupText651()
            Next
            Return AttachmentNames
        Catch ex As Exception
            ' Only the message text is kept; the new exception reaches the catch in GetProperties,
            ' which logs it.
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Builds one entry per attachment as name, LookupText608, content ID, then LookupText651,
    ''' accumulating into _attachmentids the same way GetAttachmentNames does.
    ''' </summary>
    Private Function GetAttachmentMailView() As String
        Try

            For i = 0 To message.Attachments.Count - 1
                _attachmentids = AttachmentIds & message.Attachments(i).Name & StringTable.LookupText608() & message.Attachments(i).ContentId & StringTable.LookupText651()
            Next
            Return AttachmentIds
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    Public ReadOnly Property HeadersCount() As Integer
        Get
            Return _headerscount
        End Get
    End Property

    Public ReadOnly Property ContentClass() As String
        Get
            Return _contentclass
        End Get
    End Property

    Public ReadOnly Property Returnpath() As String
        Get
            Return _returnpath
        End Get
    End Property


    Public ReadOnly Property Received() As String
        Get
            Return _received
        End Get
    End Property

    Public ReadOnly Property [Date]() As String
        Get
            Return dates
        End Get
    End Property

    Public ReadOnly Property MessageID() As String
        Get
            Return _messageID
        End Get
    End Property

    Public ReadOnly Property MimieVersion() As String
        Get
            Return _mimieversion
        End Get
    End Property

    Public ReadOnly Property ThreadIndex() As String
        Get
            Return _threadindex
        End Get
    End Property

    Public ReadOnly Property HasAttachment() As String
        Get
            Return _hasattachment
        End Get
    End Property


    Public ReadOnly Property Xmimeole() As String
        Get
            Return _xmimeole
        End Get
    End Property

    Public ReadOnly Property Xunsent() As String
        Get
            Return _xunsent
        End Get
    End Property

    Public ReadOnly Property Priority() As String
        Get
            Return _priority
        End Get
    End Property

    ''' <summary>
    ''' Joins the addresses of all To recipients, each followed by LookupText651, skipping empty
    ''' ones. The local starts as Nothing, which VB concatenation treats as an empty string, so with
    ''' no recipients the result is Nothing rather than an empty string. Example: a@x and b@y give
    ''' a@x, separator, b@y, separator.
    ''' </summary>
    Private Function GetSendToAddresses() As String
        Dim addresses As String
        Try
            addresses = Nothing
            For i = 0 To message.To.Count - 1
                If Not String.IsNullOrEmpty(message.To(i).Address) Then
                    addresses = addresses & (message.To(i).Address) & StringTable.LookupText651()
                End If
            Next
        Catch ex As Exception
            ' On failure the partial string built so far is still returned.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText756(), StringTable.LookupText807() & ex.Message)
        End Try
        Return addresses
    End Function
    ''' <summary>
    ''' Same pattern for the host part of each To address; a@x and b@x give x twice, since
    ''' duplicates are not removed.
    ''' </summary>
    Private Function GetSendToHosts() As String
        Dim hosts As String
        Try
            hosts = Nothing
            For i = 0 To message.To.Count - 1
                If Not String.IsNullOrEmpty(message.To(i).Host) Then
                    hosts = hosts & (message.To(i).Host) & StringTable.LookupText651()
                End If
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText756(), StringTable.LookupText806() & ex.Message)
        End Try
        Return hosts
    End Function

    ''' <summary>
    ''' Same pattern for the user part, the text before the host; a@x gives a.
    ''' </summary>
    Private Function GetSendToUsers() As String
        Dim users As String
        Try
            users = Nothing
            For i = 0 To message.To.Count - 1
                If Not String.IsNullOrEmpty(message.To(i).User) Then
                    users = users & (message.To(i).User) & StringTable.LookupText651()
                End If
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText756(), StringTable.LookupText805() & ex.Message)
        End Try
        Return users
    End Function
    ''' <summary>
    ''' Same pattern for display names; recipients without a display name add nothing, so this list
    ''' can be shorter than SendToAddresses and entries no longer line up by position.
    ''' </summary>
    Private Function GetSendToDisplayNames() As String
        Dim displayNames As String = Nothing
        Try
            For i = 0 To message.To.Count - 1
                If Not String.IsNullOrEmpty(message.To(i).DisplayName) Then
                    displayNames = displayNames & (message.To(i).DisplayName) & StringTable.LookupText651()
                End If
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText756(), StringTable.LookupText804() & ex.Message)
        End Try
        Return displayNames
    End Function


    ''' <summary>
    ''' Unlike the To helpers, the CC and Bcc helpers accumulate straight into their backing fields
    ''' through the public property; GetProperties relies on that side effect and does not use the
    ''' returned value.
    ''' </summary>
    Private Function GetCCDisplayNames() As String
        Dim result As String = Nothing
        Try
            For i = 0 To message.CC.Count - 1
                If Not String.IsNullOrEmpty(message.CC(i).DisplayName) Then
                    _ccdisplaynames = CCDisplayNames & (message.CC(i).DisplayName) & StringTable.LookupText651()
                End If
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText756(), StringTable.LookupText802(), StringTable.LookupText803() & ex.Message)
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Appends each non-empty CC address and separator onto _ccaddresses; because it starts from
    ''' the field's current value, a second call would repeat the whole list.
    ''' </summary>
    Private Function GetCCAddresses() As String
        Dim result As String = Nothing
        Try
            For i = 0 To message.CC.Count - 1
                If Not String.IsNullOrEmpty(message.CC(i).Address) Then
                    _ccaddresses = CCAddresses & (message.CC(i).Address) & StringTable.LookupText651()
                End If
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText756(), StringTable.LookupText796(), StringTable.LookupText797() & ex.Message)
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Same accumulation into _cchosts for the host part of each CC address.
    ''' </summary>
    Private Function GetCCHosts() As String
        Dim result As String = String.Empty
        Try
            For i = 0 To message.CC.Count - 1
                If Not String.IsNullOrEmpty(message.CC(i).Host) Then
                    _cchosts = CCHosts & (message.CC(i).Host) & StringTable.LookupText651()
                End If
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText756(), StringTable.LookupText800(), StringTable.LookupText801() & ex.Message)
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Same accumulation into _ccusers; here the return value is the accumulated field.
    ''' </summary>
    Private Function GetCCUsers() As String
        Try
            For i = 0 To message.CC.Count - 1
                If Not String.IsNullOrEmpty(message.CC(i).User) Then
                    _ccusers = CCUsers & (message.CC(i).User) & StringTable.LookupText651()
                End If
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText756(), StringTable.LookupText798(), StringTable.LookupText799() & ex.Message)
        End Try
        Return CCUsers
    End Function
    ''' <summary>
    ''' Mirrors GetCCAddresses for message.Bcc, accumulating into _bccaddresses.
    ''' </summary>
    Private Function GetBccAddresses() As String
        Dim result As String = String.Empty
        Try
            For i = 0 To message.Bcc.Count - 1
                If Not String.IsNullOrEmpty(message.Bcc(i).Address) Then
                    _bccaddresses = BccAddresses & (message.Bcc(i).Address) & StringTable.LookupText651()
                End If
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText756(), StringTable.LookupText796(), StringTable.LookupText797() & ex.Message)
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Mirrors GetCCHosts for message.Bcc, accumulating into _bcchosts.
    ''' </summary>
    Private Function GetBccHosts() As String
        Dim result As String = String.Empty
        Try
            For i = 0 To message.Bcc.Count - 1
                If Not String.IsNullOrEmpty(message.Bcc(i).Host) Then
                    _bcchosts = BccHosts & (message.Bcc(i).Host) & StringTable.LookupText651()
                End If
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText756(), StringTable.LookupText794(), StringTable.LookupText795() & ex.Message)
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Mirrors GetCCUsers for message.Bcc, accumulating into _bccusers.
    ''' </summary>
    Private Function GetBccUsers() As String
        Dim result As String = String.Empty
        Try
            For i = 0 To message.Bcc.Count - 1
                If Not String.IsNullOrEmpty(message.Bcc(i).User) Then
                    _bccusers = BccUsers & (message.Bcc(i).User) & StringTable.LookupText651()
                End If
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText756(), StringTable.LookupText792(), StringTable.LookupText793() & ex.Message)
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Mirrors GetCCDisplayNames for message.Bcc, accumulating into _bccdisplaynames.
    ''' </summary>
    Private Function GetBccDisplayNames() As String
        Dim result As String = String.Empty
        Try
            For i = 0 To message.Bcc.Count - 1
                If Not String.IsNullOrEmpty(message.Bcc(i).DisplayName) Then
                    _bccdisplaynames = BccDisplayNames & (message.Bcc(i).DisplayName) & StringTable.LookupText651()
                End If
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText756(), StringTable.LookupText792(), StringTable.LookupText793() & ex.Message)
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Order matters: ReadMimePart fills message.Headers and the attachments, and ReadProperties
    ''' then reads those headers to build the address collections. Both receive the same reader,
    ''' though ReadProperties does not read from it.
    ''' </summary>
    Private Sub ExtractMailProperties(ByVal sr As StringReader)
        Try
            ReadMimePart(sr)
            ReadProperties(sr)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText756(), StringTable.LookupText679(), StringTable.LookupText791() & ex.Message)
            Return
        End Try
    End Sub
    ''' <summary>
    ''' Tests the current header field for the LookupText620 token; a line without it ends header
    ''' parsing in ReadMimePart. If header were Nothing, Contains would throw, the catch would log
    ''' it and the function would return the default False.
    ''' </summary>
    Public Function Isvalidheadervalue() As Boolean
        Try
            If Not header.Contains(StringTable.LookupText620()) Then
                Return False
            End If
            Return True
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText756(), StringTable.LookupText789(), StringTable.LookupText790() & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Each address header is used only when the matching collection is still empty, and each block
    ''' has its own Try so a bad CC header does not stop To, From, ReplyTo or Subject from being
    ''' read.
    ''' </summary>
    Private Sub ReadProperties(ByVal sr As StringReader)

        Dim address As String = String.Empty
        Dim headerArray() As String
        Try
            If message.CC.Count = 0 AndAlso Not String.IsNullOrEmpty(message.Headers(StringTable.LookupText670())) Then
                ' Splitting on commas outside quotes keeps a quoted display name whole; pieces
                ' that fail IsValidEmail are dropped without a log entry. Duplicate addresses
                ' are kept.
                headerArray = Regex.Split(message.Headers(StringTable.LookupText670()), ",(?=(?:[^""]*""[^""]*"")*[^""]*$)")
                ' Example: for the value "Doe, J" <j@x>, k@y the text after the first comma holds
                ' one quote, an odd count, so no split happens there; after the second comma it
                ' holds none, an even count, so the split gives two pieces.
                For i As Integer = 0 To headerArray.Length - 1
                    If IsValidEmail(headerArray(i)) Then
                        Dim msg As New System.Net.Mail.MailAddress(headerArray(i))
                        message.CC.Add(msg)
                    End If
                Next
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText756(), StringTable.LookupText783(), StringTable.LookupText784() & ex.Message)
        End Try
        Try
            If message.To.Count = 0 AndAlso Not String.IsNullOrEmpty(message.Headers(StringTable.LookupText673())) Then
                ' Same quote-aware split as for CC, applied to the To header value.
                headerArray = Regex.Split(message.Headers(StringTable.LookupText673()), ",(?=(?:[^""]*""[^""]*"")*[^""]*$)")
                For i As Integer = 0 To headerArray.Length - 1
                    If IsValidEmail(headerArray(i)) Then
                        Dim msg As New System.Net.Mail.MailAddress(headerArray(i))
                        message.To.Add(msg)
                    End If
                Next
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText756(), StringTable.LookupText783(), StringTable.LookupText785() & ex.Message)
        End Try
        Try
            ' The whole From value must pass IsValidEmail as a single address; if it does not,
            ' From stays Nothing and the From properties stay Nothing.
            If message.From Is Nothing AndAlso Not String.IsNullOrEmpty(message.Headers(StringTable.LookupText675())) Then
                If IsValidEmail(message.Headers(StringTable.LookupText675())) Then
                    message.From = New System.Net.Mail.MailAddress(message.Headers(StringTable.LookupText675()).ToString())
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText756(), StringTable.LookupText783(), StringTable.LookupText786() & ex.Message)
        End Try
        Try
            ' message.ReplyTo follows the same single-address rule as From.
            If message.ReplyTo Is Nothing AndAlso Not String.IsNullOrEmpty(message.Headers(StringTable.LookupText676())) Then
                If IsValidEmail(message.Headers(StringTable.LookupText676())) Then
                    message.ReplyTo = New System.Net.Mail.MailAddress(message.Headers(StringTable.LookupText676()).ToString())
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText756(), StringTable.LookupText783(), StringTable.LookupText787() & ex.Message)
        End Try
        Try
            ' GetHeaderValue matches the key ignoring case and returns an empty string when no
            ' such header exists, so Subject becomes empty rather than Nothing.
            If String.IsNullOrEmpty(message.Subject) Then
                message.Subject = GetHeaderValue(message.Headers, StringTable.LookupText678())
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText756(), StringTable.LookupText783(), StringTable.LookupText788() & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reads one header block up to the first empty line or end of input, stores each header in
    ''' message.Headers, then decides from the content type whether to skip the body or record it as
    ''' an attachment, and continues with the next part by calling itself directly or through
    ''' SkipBodyPart. Recursion depth therefore grows by one per MIME part.
    ''' </summary>
    Private Sub ReadMimePart(ByVal sr As StringReader)
        Try
            Dim tempMail As New System.Net.Mail.MailMessage()
            Dim contentType As New System.Net.Mime.ContentType()
            Dim currentHeader As String = String.Empty
            Dim line As String
            While True
                ' ReadLine also stores the line in header, which the checks below read; at end of
                ' input sr.ReadLine gives Nothing and the loop exits as on a blank line.
                line = ReadLine(sr.ReadLine())
                If String.IsNullOrEmpty(line) Then
                    Exit While
                End If
                ' A line matching the LookupText667 pattern is a continuation: after its leading
                ' tabs and spaces are trimmed it is appended, with LookupText668 between, to the
                ' value of the header read just before.
                If Regex.IsMatch(header, StringTable.LookupText667()) Then
                    'Processing multiline (folding) header
                    message.Headers.Set(currentHeader, GetHeaderValue(message.Headers, currentHeader) & StringTable.LookupText668() & header.TrimStart(ControlChars.Tab, " "c))
                Else
                    If Isvalidheadervalue() Then
                        ' The name is everything before the first colon, lowercased, so keys in
                        ' message.Headers are lowercase. Example: Received: from a:b gives key
                        ' received and value from a:b, since only the first colon splits.
                        currentHeader = header.Substring(0, header.IndexOf(":"c)).ToLower()
                        ' Headers with an empty value after the colon are not stored, though
                        ' currentHeader still names them for any continuation line.
                        If Not String.IsNullOrEmpty(header.Substring(header.IndexOf(":"c) + 1).TrimStart(" "c)) Then
                            If header.Substring(header.IndexOf(":"c) + 1).TrimStart(" "c).Contains(StringTable.LookupText776()) Then
                                ' Part headers go into the same message.Headers as the top-level
                                ' ones, so Set replaces an earlier value under the same key.
                                message.Headers.Set(currentHeader, header.Substring(header.IndexOf(":"c) + 1).TrimStart(" "c))
                            Else
                                message.Headers.Set(currentHeader, header.Substring(header.IndexOf(":"c) + 1).TrimStart(" "c))
                            End If
                        End If
                    Else
                        ' A line without the LookupText620 token is not treated as a header;
                        ' parsing of this part stops here and no body is read.
                        Return
                    End If
                End If
            End While

            ' Without the LookupText666 key nothing after the headers is examined.
            If Not ContentTypeExists(message.Headers.Keys) Then
                Return
            End If

            ' currentHeader is empty only if the block had no header lines, in which case
            ' contentType keeps its default.
            If Not String.IsNullOrEmpty(currentHeader) Then
                If Not String.IsNullOrEmpty(message.Headers(StringTable.LookupText666())) Then
                    contentType = New System.Net.Mime.ContentType(message.Headers(StringTable.LookupText666()))
                    If Not contentType.Boundary Is Nothing Then
                        ' Keeps the text after the first period; with no period IndexOf gives -1,
                        ' so the whole boundary is kept. Example: a boundary of abc.123 gives 123.
                        ' Delimiter lines are matched with Contains, so the shortened text still
                        ' finds lines holding the full boundary.
                        boundary = contentType.Boundary.Substring(contentType.Boundary.IndexOf("."c) + 1).TrimStart(" "c)
                    End If
                Else
                    ' If Content-Type is empty skip body part
                    SkipBodyPart(boundary, sr)
                End If
            End If
            ' Three media types are always skipped; two others and every remaining type become
            ' attachments when the part carries a name parameter and are skipped otherwise.
            Select Case contentType.MediaType
                Case StringTable.LookupText777(), StringTable.LookupText778(), StringTable.LookupText779()
                    ' SkipBodyPart moves to the next boundary and parses the following part, so
                    ' Return here ends this level only after the rest of the message has been
                    ' handled.
                    SkipBodyPart(boundary, sr)
                    Return
                Case StringTable.LookupText780(), StringTable.LookupText781()
                    Dim buffer As Byte() = Nothing
                    If contentType.Name Is Nothing Then
                        SkipBodyPart(boundary, sr)
                        Return
                    Else
                        ' Discards body lines up to the next line containing the boundary; if the
                        ' input ends first, ReadLine gives Nothing, TrimEnd throws and the catch
                        ' below logs it, ending the parse.
                        Do
                        Loop While Not ReadLine(sr.ReadLine()).TrimEnd().Contains(boundary)
                        ' The attachment gets an empty MemoryStream, so only its content type and
                        ' name are recorded; the part's body text is not kept.
                        Dim attachment As New System.Net.Mail.Attachment(New IO.MemoryStream, contentType)
                        message.Attachments.Add(attachment)
                        contentType.Name = Nothing
                        ' Resets the stored content type to a default one, so a following part
                        ' with no content-type header of its own is not read with this part's type
                        ' and name.
                        message.Headers.Set(StringTable.LookupText666(), New System.Net.Mime.ContentType().ToString())
                        ' Parses the part after the boundary; the nested call continues from the
                        ' reader's current position.
                        ReadMimePart(sr)
                    End If

                ' Behaves like the branch above, so types not listed in either case are handled
                ' the same way.
                Case Else
                    If contentType.Name Is Nothing Then
                        SkipBodyPart(boundary, sr)
                    Else
                        Do
                        Loop While Not ReadLine(sr.ReadLine()).TrimEnd().Contains(boundary)
                        Dim attachment As New System.Net.Mail.Attachment(New IO.MemoryStream, contentType)
                        message.Attachments.Add(attachment)
                        contentType.Name = Nothing
                        message.Headers.Set(StringTable.LookupText666(), New System.Net.Mime.ContentType().ToString())
                        ReadMimePart(sr)
                    End If

            End Select

        Catch ex As Exception
            ' Errors are logged and end this level; headers and attachments already stored remain
            ' in message.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText756(), StringTable.LookupText669(), StringTable.LookupText782() & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The comparison is case-sensitive, so LookupText666 must match the lowercased keys written by
    ''' ReadMimePart exactly. If enumeration throws, the error is logged and the default False is
    ''' returned.
    ''' </summary>
    Public Function ContentTypeExists(ByVal headerKeys As System.Collections.Specialized.NameObjectCollectionBase.KeysCollection) As Boolean
        Try
            For Each key As String In headerKeys
                If String.Equals(key, StringTable.LookupText666()) Then
                    Return True
                End If
            Next
            Return False
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText756(), StringTable.LookupText774(), StringTable.LookupText775() & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Reads lines until one containing the boundary, then parses what follows as the next part.
    ''' With an empty boundary there is no next part and nothing more is read. If the
    ''' stream ends first, ReadLine gives Nothing, TrimEnd throws and the catch below logs it, which
    ''' ends parsing.
    ''' </summary>
    Private Sub SkipBodyPart(ByVal Boundary As String, ByVal sr As StringReader)
        Try
            If Not String.IsNullOrEmpty(Boundary) Then
                Do
                Loop While Not ReadLine(sr.ReadLine()).TrimEnd.Contains(Boundary)
                ReadMimePart(sr)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText756(), StringTable.LookupText773(), ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Linear, case-insensitive search over the keys that returns the first match, or String.Empty
    ''' when none matches or the search fails; a missing key never yields Nothing.
    ''' </summary>
    Private Function GetHeaderValue(ByVal headers As System.Collections.Specialized.NameValueCollection, ByVal part As String) As String
        Try
            For Each key As String In headers.Keys
                If (key.Equals(part, StringComparison.InvariantCultureIgnoreCase)) Then
                    Return headers(key)
                End If
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText756(), StringTable.LookupText771(), StringTable.LookupText772() & ex.Message)
        End Try
        Return String.Empty
    End Function

    ''' <summary>
    ''' Two checks must both pass: the LookupText665 pattern through IsReg, then constructing a
    ''' MailAddress, whose exception means the text cannot be parsed as one address. A Nothing input
    ''' makes Regex.Match throw inside IsReg, which logs it and returns False.
    ''' </summary>
    Private Function IsValidEmail(ByVal email As String) As Boolean
        Try
            If IsReg(email) Then
                Try
                    ' Uses MailAddress to validate the address
                    Dim address As New System.Net.Mail.MailAddress(email)
                    Return True
                Catch formatEx As Exception
                    ' Not a valid mail address
                    Return False
                End Try
            End If
            Return False
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText756(), StringTable.LookupText769(), StringTable.LookupText770() & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Exists for its side effect: every line read anywhere in the parser passes through here and
    ''' becomes the current header field value, including body and boundary lines.
    ''' </summary>
    Private Function ReadLine(ByVal line As String) As String
        Try
            header = line
            Return header
        Catch ex As Exception
            Throw New Exception(ex.Message)

        End Try
    End Function
    ''' <summary>
    ''' Builds a new Regex from LookupText665 on every call; any exception, including one from a
    ''' Nothing input, is logged and treated as no match.
    ''' </summary>
    Private Function IsReg(ByVal email As String) As Boolean
        Try
            Dim reg As Regex = New Regex(StringTable.LookupText665())
            Dim M As Match = reg.Match(email)
            Return M.Success
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText756(), StringTable.LookupText767(), StringTable.LookupText768() & ex.Message)
            Return False
        End Try
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            message.Dispose()
            message.Dispose()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText756(), StringTable.LookupText745(), StringTable.LookupText766() & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Copies parsed data from message into the backing fields. Each group has its own Try, so a
    ''' logged failure in one group leaves only that group's fields at Nothing.
    ''' </summary>
    Private Sub GetProperties()

        ' Check for message object
        If Not message Is Nothing Then
            ' Process MIME header properties

            Try
                ' Header collection header values
                If Not message.Headers Is Nothing Then
                    ' Counts the distinct keys stored by ReadMimePart, which include headers from
                    ' body parts.
                    _headerscount = message.Headers.Count
                    _contentclass = message.Headers.Get(StringTable.LookupText692())
                    _returnpath = message.Headers.Get(StringTable.LookupText691())
                    _received = message.Headers.Get(StringTable.LookupText690())
                    dates = message.Headers.Get(StringTable.LookupText255())
                    _messageID = message.Headers.Get(StringTable.LookupText689())
                    _mimieversion = message.Headers.Get(StringTable.LookupText688())
                    _threadindex = message.Headers.Get(StringTable.LookupText687())
                    _hasattachment = message.Headers.Get(StringTable.LookupText686())
                    _xmimeole = message.Headers.Get(StringTable.LookupText685())
                    _xunsent = message.Headers.Get(StringTable.LookupText754())
                    _priority = message.Headers.Get(StringTable.LookupText755())
                    ' Taken from message.Subject, which ReadProperties set from the header, rather
                    ' than from the headers collection directly.
                    _subject = message.Subject
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText756(), StringTable.LookupText757(), StringTable.LookupText758(), ex.Message)
            End Try
            Try
                ' Address headers
                If Not message.From Is Nothing Then
                    ' From is set only when ReadProperties accepted the From header, so an invalid
                    ' From leaves all four fields Nothing.
                    _fromaddress = message.From.Address
                    _fromdisplayname = message.From.DisplayName
                    _fromhost = message.From.Host
                    _fromuser = message.From.User
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText756(), StringTable.LookupText757(), StringTable.LookupText759(), ex.Message)
            End Try
            Try

                ' Address Collection
                If Not message.Bcc Is Nothing Then
                    _bcccount = message.Bcc.Count
                End If
                If Not message.To Is Nothing Then
                    ' Counts are stored into string fields; for example 2 becomes "2".
                    _sendtocount = message.To.Count
                End If
                If Not message.CC Is Nothing Then
                    _cccount = message.CC.Count
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText756(), StringTable.LookupText757(), StringTable.LookupText760(), ex.Message)
            End Try
            ' When ReplyTo is Nothing, the first access below throws; the catch logs it and the
            ' four reply-to fields stay Nothing.
            Try
                ' Address headers
                _replytoaddress = message.ReplyTo.Address
                _replytodisplayname = message.ReplyTo.DisplayName
                _replytohost = message.ReplyTo.Host
                _replytouser = message.ReplyTo.User
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText756(), StringTable.LookupText757(), StringTable.LookupText761(), ex.Message)
            End Try
            Try
                ' These helpers write their fields directly, so their return values are not
                ' assigned here.
                GetCCAddresses()
                GetCCDisplayNames()
                GetCCHosts()
                GetCCUsers()
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText756(), StringTable.LookupText757(), StringTable.LookupText762(), ex.Message)
            End Try
            Try
                GetBccAddresses()
                GetBccDisplayNames()
                GetBccHosts()
                GetBccUsers()
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText756(), StringTable.LookupText757(), StringTable.LookupText763(), ex.Message)
            End Try
            Try
                ' Unlike the CC and Bcc helpers, the To helpers return their lists, which are
                ' assigned here.
                _sendtoaddresses = GetSendToAddresses()
                senttodisplaynames = GetSendToDisplayNames()
                _sendtohosts = GetSendToHosts()
                _sendtousers = GetSendToUsers()

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText756(), StringTable.LookupText757(), StringTable.LookupText764(), ex.Message)
            End Try
            Try
                ' Attachment Collection
                If Not message.Attachments Is Nothing Then
                    attachments = message.Attachments.Count
                    ' Both helpers start from the current field values, so they must run only once
                    ' per object.
                    _attachmentids = GetAttachmentMailView()
                    _attachmentnames = GetAttachmentNames()
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText756(), StringTable.LookupText757(), StringTable.LookupText765(), ex.Message)
            End Try
        End If
        ' Releases message and its attachments; the fields keep the copied strings, so the
        ' properties still work after this.
        message.Dispose()
    End Sub

End Class
End Namespace
