' Reads a Msg compound file through the OleStorage wrapper and exposes its sender, recipients,
' subject, body, attachment names, header values and message times as read-only values. The
' constructor opens the storage and passes its top-level elements to OpenMailMessage. That method
' routes each stream by its name to a field, to the header-text parser (ParseMessage,
' ParseMessageAttachments, valid) or to the binary property parsers
' (ParseRecipientPropertyStream). Header lines collect in the shared _mailMessage.Headers, with
' _key and _headerValue carrying state from one line to the next. ParseRemainingmessage then fills
' To, CC, From, ReplyTo and Subject from those headers where the streams did not. All parsing
' happens once, in the constructor; only the From values are finished later, by
' AssociateFromMailAddress, when a From getter is first read.
Imports System.Net.Mail
Imports Pelvera.Windows.Application.Logging
Imports System.Text.RegularExpressions
Imports System.IO
Imports System.Net.Mime
Imports System.Text
Imports FileSystem.OleStorage


Namespace FileSystem
    ''' <summary>
    '''  Gets all the special properties and parse all the mail message properties
    ''' </summary>
    ''' <remarks>
    '''  Parse the properties by using  Msg specification  with out any internal and external dependencies.
    ''' </remarks>
    Friend Class FsMsgSpecialPropertyReader

#Region "Variables"

        ''' <summary>
        ''' Property type codes, compared against the low 16 bits of each 16-byte entry in a
        ''' property stream. In the parsers below, PT_LONG gates the reads of recipient type and
        ''' PT_SYSTIME gates the reads of message times.
        ''' </summary>
        Private PT_UNSPECIFIED As UInt16 = &H0    ' unspecified
        Private PT_NULL As UInt16 = &H1        ' null property value
        Private PT_I2 As UInt16 = &H2    ' short (signed 16 bit)
        ''' <summary>
        ''' A PT_LONG entry carries an Int32 at entry offset 8. For the recipient-type code, the
        ''' value 1 or 2 decides whether the address goes to the To list or the CC list.
        ''' </summary>
        Private PT_LONG As UInt16 = &H3    ' long (signed 32 bit)
        Private PT_R4 As UInt16 = &H4    ' 4-byte floating point
        Private PT_DOUBLE As UInt16 = &H5    ' floating point double
        Private PT_CURRENCY As UInt16 = &H6    ' signed 64-bit int (decimal w/ 4 digits right of decimal pt)
        Private PT_APPTIME As UInt16 = &H7    ' application time
        Private PT_ERROR As UInt16 = &HA    ' 32-bit error value
        Private PT_BOOLEAN As UInt16 = &HB    ' 16-bit boolean (non-zero true)
        Private PT_OBJECT As UInt16 = &HD    ' embedded object in a property
        Private PT_I8 As UInt16 = &H14    ' 8-byte signed integer
        Private PT_STRING8 As UInt16 = &H1E   ' null terminated 8 bit character string
        Private PT_UNICODE As UInt16 = &H1F    ' null terminated Unicode string
        ''' <summary>
        ''' A PT_SYSTIME entry carries an Int64 FILETIME at entry offset 8, which the second
        ''' ParseRecipientPropertyStream overload converts with DateTime.FromFileTime.
        ''' </summary>
        Private PT_SYSTIME As UInt16 = &H40    ' FILETIME 64-bit int w/ number of 100ns periods since Jan 1,1601
        Private PT_CLSID As UInt16 = &H48    ' OLE GUID
        Private PT_BINARY As UInt16 = &H102   ' uninterpreted (variable length)


#End Region

        ''' <summary>
        ''' 1. opens the Msg file in a raw stream
        ''' 2. extract the files available in the raw data stream
        ''' 3. reads each property file and storing the properties in corresponding class variables.
        '''    a. If the property is header look like,
        '''      if the property is added in the exiting header values
        '''         Summerize total mail data and  property variables
        ''' </summary>
        ''' <param name="Filename"></param>
        ''' <remarks></remarks>
        Public Sub New(ByVal Filename As String)
            ' Declared outside the Try so that the Finally can dispose whatever storage was
            ' opened, even when a later step throws.
            Dim strg As Storage = Nothing
            Try
                _fileName = Filename
                ' Opened with the ShareExclusive mode. The storage is released only by the Dispose
                ' in Finally, after every stream has been read.
                strg = New Storage(Filename, Storage.Modes.ShareExclusive)
                Dim elements As Storage.StorageElementsCollection = Nothing
                ' This StatStg instance is only a starting value: OpenMailMessage uses its
                ' parameter as the For Each variable, so each element overwrites it.
                Dim statStg As StatStg = New StatStg()
                ' Only the root's direct children are listed here; OpenMailMessage opens and walks
                ' the attachment and recipient sub-storages itself.
                elements = strg.Elements()
                ' An empty storage skips parsing entirely, leaving every property at its initial
                ' value: empty strings and zero counts.
                If (elements.Count > 0) Then
                    OpenMailMessage(strg, statStg, elements)
                End If
            Catch ex As Exception
                ' Exceptions are logged and swallowed, so a bad file does not make construction
                ' fail; it yields an instance that reports no data.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(My.ResourceString.AppName, My.ResourceString.Eimapi, ex.Message)
            Finally
                If (Not strg Is Nothing) Then
                    strg.Dispose()
                End If
            End Try
        End Sub

#Region " PROPERTIES "
        ''' <summary>
        ''' The working container for parsed data. Header lines, the To, CC, From and ReplyTo
        ''' addresses, and a header-derived subject are stored in it, while most stream text goes to
        ''' the plain fields below.
        ''' </summary>
        Private _mailMessage As New MailMessage()
        ''' <summary>
        ''' Holds the most recent line read through ReadHeaderValue. Isvalidheadervalue and the
        ''' header loop in ParseMessageAttachments inspect it.
        ''' </summary>
        Private _headerValue As String = String.Empty
        ''' <summary>
        ''' The lowercased name of the last header stored, so that a continuation line can be
        ''' appended to that header's value.
        ''' </summary>
        Private _key As String = String.Empty
        ''' <summary>
        ''' Attachment names, each followed by the ArgumentSeparator resource. _attachmentCount
        ''' grows by one for each name appended.
        ''' </summary>
        Private _attachments As String = String.Empty
        Private _attachmentCount As Integer = 0
        Private _subject As String = String.Empty
        Private _sender As String = String.Empty
        Private _body As String = String.Empty
        ''' <summary>
        ''' Display names from the To stream, with a trailing Comma resource appended. Set to
        ''' Nothing when the stream text is empty.
        ''' </summary>
        Private _toDisplayNames As String = String.Empty
        Private _toCount As Integer = 0
        Private _ccCount As Integer = 0
        Private _ccDisplayNames As String = String.Empty
        ''' <summary>
        ''' _recipientNames and _recipientAddress gain one entry per recipient stream read, each
        ''' followed by ArgumentSeparator.
        ''' </summary>
        Private _recipientNames As String = String.Empty
        Private _recipientAddress As String = String.Empty
        Private _title As String = String.Empty
        Private _fileName As String = String.Empty
        Private _senderMailAddress As String = String.Empty
        Private _senderName As String = String.Empty
        Private _senderDisplayName As String = String.Empty
        ''' <summary>
        ''' These four time fields receive Date values that are converted to String on assignment,
        ''' so their text follows the current culture's date format.
        ''' </summary>
        Private _messageCreationTime As String = String.Empty
        Private _messageLastModificationTime As String = String.Empty
        Private _messageSubmitTime As String = String.Empty
        Private _messageDeliveryTime As String = String.Empty
        ''' <summary>
        ''' Addresses taken from the recipient property streams and split by recipient type. They
        ''' are the fallback list when _mailMessage.To or _mailMessage.CC holds no parsed address.
        ''' </summary>
        Private _ccAddresses As New List(Of String)
        Private _toAddresses As New List(Of String)

        ''' <summary>
        ''' Sets the from mail address of the message from the sender details.
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub AssociateFromMailAddress()
            ' Fills From only when the header parsing left it Nothing, so a valid From header wins
            ' over the sender streams. A display name is attached only when one was read.
            Try
                If _mailMessage.From Is Nothing AndAlso Not String.IsNullOrEmpty(_senderMailAddress) Then
                    If String.IsNullOrEmpty(_senderDisplayName) Then
                        _mailMessage.From = New System.Net.Mail.MailAddress(_senderMailAddress)
                    Else
                        _mailMessage.From = New System.Net.Mail.MailAddress(_senderMailAddress, _senderDisplayName)
                    End If
                End If
            Catch ex As Exception
                ' A malformed _senderMailAddress makes the MailAddress constructor throw. The
                ' failure is logged and From stays Nothing, so the next getter call repeats the
                ' attempt and the log entry.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(My.ResourceString.AppName, My.ResourceString.eapr, _senderMailAddress, _senderDisplayName, ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Get the from mail address.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property FromAddress() As String
            Get
                ' Falls back to the raw sender-stream text when that text could not be turned into
                ' a MailAddress, and returns an empty string when neither source exists.
                Try
                    AssociateFromMailAddress()
                    If Not _mailMessage.From Is Nothing Then
                        Return _mailMessage.From.Address
                    Else
                        If Not String.IsNullOrEmpty(_senderMailAddress) Then
                            Return _senderMailAddress
                        End If
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(My.ResourceString.AppName, My.ResourceString.eeva, ex.Message)
                End Try
                Return String.Empty
            End Get
        End Property

        ''' <summary>
        ''' Get the from display name.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property FromDisplayName() As String
            Get
                ' With a parsed From, an empty display name falls back to _sender. Without a From,
                ' the result is an empty string even when _sender has text.
                Try
                    AssociateFromMailAddress()
                    If Not _mailMessage.From Is Nothing Then
                        If String.IsNullOrEmpty(_mailMessage.From.DisplayName) Then
                            Return _sender
                        Else
                            Return _mailMessage.From.DisplayName
                        End If
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(My.ResourceString.AppName, My.ResourceString.Eep, ex.Message)
                End Try
                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property FromHost() As String
            Get
                ' Host is the domain part of the parsed From address; the result is empty when no
                ' From could be built.
                Try
                    AssociateFromMailAddress()
                    If Not _mailMessage.From Is Nothing Then
                        Return _mailMessage.From.Host
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(My.ResourceString.AppName, My.ResourceString.eequ, ex.Message)
                End Try
                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property FromUser() As String
            Get
                ' User is the local part of the parsed From address, taken before the @.
                Try
                    AssociateFromMailAddress()
                    If Not _mailMessage.From Is Nothing Then
                        Return _mailMessage.From.User
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(My.ResourceString.AppName, My.ResourceString.eer, ex.Message)
                End Try
                Return String.Empty
            End Get
        End Property
        ''' <summary>
        ''' Get the subject from the Msg file.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Subject() As String
            Get
                ' Returns the Subject stream's text. A subject read from the headers goes into
                ' _mailMessage.Subject instead, which this getter does not read.
                Return _subject
            End Get
        End Property

        ''' <summary>
        ''' Get the title from the Msg file.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Title() As String
            Get
                ' Text of the stream whose name starts with the Title resource, with trailing null
                ' characters removed.
                Return _title
            End Get
        End Property

        ''' <summary>
        ''' Get the sender details from the Msg file.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Sender() As String
            Get
                ' The Sender branch overwrites _sender, and each IdSenderEmailAddress stream
                ' appends its text plus a Comma resource. The final text therefore depends on the
                ' order in which the streams are enumerated.
                Return _sender
            End Get
        End Property

        Public ReadOnly Property ReplyToAddress() As String
            Get
                Try
                    ' ReplyTo is set only by ParseRemainingmessage, from a valid reply-to header.
                    ' These four getters have no fallback to stream data.
                    If Not _mailMessage.ReplyTo Is Nothing Then
                        Return _mailMessage.ReplyTo.Address
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(My.ResourceString.AppName, My.ResourceString.eex, ex.Message)
                End Try
                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property ReplyToDisplayName() As String
            Get
                Try
                    If Not _mailMessage.ReplyTo Is Nothing Then
                        Return _mailMessage.ReplyTo.DisplayName
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(My.ResourceString.AppName, My.ResourceString.eey, ex.Message)
                End Try
                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property ReplyToHost() As String
            Get
                Try
                    If Not _mailMessage.ReplyTo Is Nothing Then
                        Return _mailMessage.ReplyTo.Host
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(My.ResourceString.AppName, My.ResourceString.eeqz, ex.Message)
                End Try
                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property ReplyToUser() As String
            Get
                Try
                    If Not _mailMessage.ReplyTo Is Nothing Then
                        Return _mailMessage.ReplyTo.User
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(My.ResourceString.AppName, My.ResourceString.efa, ex.Message)
                End Try
                Return String.Empty
            End Get
        End Property

        ''' <summary>
        ''' Gets or sets the body parts of contains in the Msg file.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Body() As String
            Get
                ' Holds the text of whichever of the Body and HtmlBody streams OpenMailMessage met
                ' last, because both branches overwrite this field.
                Return _body
            End Get
            Set(ByVal value As String)
            End Set
        End Property

        ''' <summary>
        ''' Gets the number of to address contains in the Msg file.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property SendToCount() As Integer
            Get
                ' Counted by splitting the To display-name text in OpenMailMessage, not from the
                ' parsed address collection, so the two totals can differ.
                Return _toCount
            End Get
        End Property

        ''' <summary>
        ''' Gets the number of CC address contains in the Msg file.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property ccCount() As Integer
            Get
                ' Counted with the same split-minus-one rule applied to the CC display-name text.
                Return _ccCount
            End Get
        End Property

        ''' <summary>
        ''' Gets the SendTo Address collection  available in the Msg file.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property SendTo() As MailAddressCollection
            Get
                ' Holds the addresses parsed from the To header by ParseRemainingmessage. It stays
                ' empty when the header was missing or no entry passed ValidateEmail.
                Return _mailMessage.To
            End Get
        End Property

        ''' <summary>
        ''' Gets the To display name collection.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property SendToDisplayNames() As String
            Get
                ' Can return Nothing when the To stream existed but was empty.
                Return GetSendToDisplayNames()
            End Get
        End Property

        ''' <summary>
        ''' Gets the To address collection.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property SendToAddresses() As String
            Get
                ' Returns text from one of two sources with different separators;
                ' GetSendToAddresseCollection describes the choice.
                Return GetSendToAddresseCollection()
            End Get
        End Property

        Public ReadOnly Property SendToHosts() As String
            Get
                Return GetSendToHosts()
            End Get
        End Property

        Public ReadOnly Property SendToUsers() As String
            Get
                Return GetSendToUsers()
            End Get
        End Property
        ''' <summary>
        ''' Gets the SendTo CC Address collection  available in the Msg file.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property CC() As MailAddressCollection
            Get
                Return _mailMessage.CC
            End Get
        End Property

        ''' <summary>
        ''' Gets the CC display name collection.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property CCDisplayNames() As String
            Get
                ' Can return Nothing when the CC stream existed but was empty.
                Return GetCcDisplayNames()
            End Get
        End Property

        ''' <summary>
        ''' Gets the CC address collection.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property CCAddresses() As String
            Get
                ' Uses the parsed CC addresses first and falls back to the recipient-stream list;
                ' see GetCcAddressCollection.
                Return GetCcAddressCollection()
            End Get
        End Property

        ''' <summary>
        ''' Gets the CC host address name collection.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property CCHosts() As String
            Get
                Return GetCcHosts()
            End Get
        End Property

        ''' <summary>
        ''' Gets the CC user name collection.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property CCUsers() As String
            Get
                Return GetCcUsers()
            End Get
        End Property

        ''' <summary>
        ''' Gets the Recipients names available in the Msg file.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property RecipientNames() As String
            Get
                ' One entry per recipient display-name stream, in enumeration order, each followed
                ' by ArgumentSeparator. Trailing null characters are kept.
                Return _recipientNames
            End Get
        End Property

        ''' <summary>
        ''' Gets the Recipient addresses available in the Msg file.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property RecipientAddress() As String
            Get
                Return _recipientAddress
            End Get
        End Property

        ''' <summary>
        ''' Gets the Attachment count  contains in the Msg file.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property AttachmentCount() As Integer
            Get
                ' Counts only attachment storages that contained a file-name stream.
                Return _attachmentCount
            End Get
        End Property

        ''' <summary>
        ''' Gets the Attachment names available in the Msg file.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property AttachmentNames() As String
            Get
                Return _attachments
            End Get
        End Property

        ''' <summary>
        ''' Gets the header count available in the Msg file 
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks> 
        ''' If any properties are inside the header values,   add the header values.
        ''' </remarks>
        Public ReadOnly Property HeadersCount() As Integer
            Get
                ' Counts distinct header keys. A header name that repeats counts once, because
                ' each indexer assignment replaces the earlier value.
                Return _mailMessage.Headers.Count
            End Get
        End Property

        ''' <summary>
        ''' Gets the reading confirmation message
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property ContentClass() As String
            Get
                ' Each header getter looks up a key named by a resource string and returns Nothing
                ' when that header was never stored.
                Return _mailMessage.Headers.Get(My.ResourceString.ContentClass)
            End Get
        End Property

        ''' <summary>
        ''' Gets the return path of the mail message 
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Returnpath() As String
            Get
                Return _mailMessage.Headers.Get(My.ResourceString.Returnpath)
            End Get
        End Property

        ''' <summary>
        ''' Gets the receipt of a mail message
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Received() As String
            Get
                Return _mailMessage.Headers.Get(My.ResourceString.Received)
            End Get
        End Property
        ''' <summary>
        ''' Gets the date of a mail message submitted
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property _date() As String
            Get
                Return _mailMessage.Headers.Get(My.ResourceString._date)
            End Get
        End Property
        ''' <summary>
        ''' the submitted time of a mail message 
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property MessageSubmitTime() As String
            Get
                ' Set from a PT_SYSTIME entry in the top-level property stream. It stays empty
                ' when that entry is absent.
                Return _messageSubmitTime
            End Get
        End Property
        ''' <summary>
        ''' Gets the delivery time of a mail message
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property MessageDeliveryTime() As String
            Get
                Return _messageDeliveryTime
            End Get
        End Property
        ''' <summary>
        ''' Gets the creation time of a mail message
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property MessageCreationTime() As String
            Get
                Return _messageCreationTime
            End Get
        End Property
        ''' <summary>
        ''' Gets the message last modification time 
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property MessageLastModificationTime() As String
            Get
                Return _messageLastModificationTime
            End Get
        End Property
        ''' <summary>
        ''' Gets the message id of a mail message 
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property MessageID() As String
            Get
                Return _mailMessage.Headers.Get(My.ResourceString.MessageId)
            End Get
        End Property
        ''' <summary>
        ''' Gets the mimie version of a mail message .
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property MimieVersion() As String
            Get
                Return _mailMessage.Headers.Get(My.ResourceString.MimieVersion)
            End Get
        End Property
        ''' <summary>
        ''' Gets the thread index of a mail message 
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property ThreadIndex() As String
            Get
                Return _mailMessage.Headers.Get(My.ResourceString.ThreadIndex)
            End Get
        End Property
        ''' <summary>
        ''' know whether the header contains attachment or not 
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property HasAttachment() As String
            Get
                Return _mailMessage.Headers.Get(My.ResourceString.HasAttachment)
            End Get
        End Property
        ''' <summary>
        ''' Gets the value of Microsoft office.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Xmimeole() As String
            Get
                Return _mailMessage.Headers.Get(My.ResourceString.Xmimeole)
            End Get
        End Property

#End Region

        ''' <summary>
        ''' Gets the separated to addresses.
        ''' </summary>
        ''' <returns> Separated to addresses. </returns>
        ''' <remarks> 
        ''' Gets the to addresses available in the constuctor   formed List variable.
        ''' </remarks>
        Private Function GetSendToAddresseCollection() As String
            Dim _sendto As String = String.Empty
            Try
                If Not _mailMessage.To Is Nothing AndAlso _mailMessage.To.Count > 0 Then
                    For i As Integer = 0 To (_mailMessage.To.Count - 1)
                        ' Empty addresses are skipped so that they add no extra separator.
                        If (Not String.IsNullOrEmpty(_mailMessage.To(i).Address)) Then
                            _sendto = _sendto + _mailMessage.To(i).Address + My.ResourceString.ArgumentSeparator
                        End If
                    Next
                Else
                    _sendto = String.Join(My.ResourceString.Comma, _toAddresses.ToArray())
                End If

            Catch ex As Exception
                ' After a failure is logged, the text built so far is returned.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(My.ResourceString.AppName, My.ResourceString.eesq, ex.Message)
            End Try
            Return _sendto
        End Function

        ''' <summary>
        ''' Uses the same loop as the address list, but over each Host part. There is no fallback to
        ''' _toAddresses, so the result is empty when only the recipient streams supplied To
        ''' addresses.
        ''' </summary>
        Private Function GetSendToHosts() As String
            Try
                Dim _sendToHost As String = String.Empty
                For i As Integer = 0 To (_mailMessage.To.Count - 1)
                    If (Not String.IsNullOrEmpty(_mailMessage.To(i).Host)) Then
                        _sendToHost = _sendToHost + _mailMessage.To(i).Host + My.ResourceString.ArgumentSeparator
                    End If
                Next
                Return _sendToHost
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(My.ResourceString.AppName, My.ResourceString.eesp, ex.Message)
            End Try
            Return String.Empty
        End Function

        ''' <summary>
        ''' Builds the list of User parts, each followed by ArgumentSeparator, with the same lack of
        ''' a fallback.
        ''' </summary>
        Private Function GetSendToUsers() As String
            Try
                Dim _sendToHost As String = String.Empty
                For i As Integer = 0 To (_mailMessage.To.Count - 1)
                    If (Not String.IsNullOrEmpty(_mailMessage.To(i).User)) Then
                        _sendToHost = _sendToHost + _mailMessage.To(i).User + My.ResourceString.ArgumentSeparator
                    End If
                Next
                Return _sendToHost
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(My.ResourceString.AppName, My.ResourceString.eeso, ex.Message)
            End Try
            Return String.Empty
        End Function


        ''' <summary>
        ''' Gets the comma (,) separated to display name.
        ''' </summary>
        ''' <returns> Comma (,) separated  to display name. </returns>
        ''' <remarks> Gets the collection of to display names available in the constructor separated by comma (,) </remarks>
        Private Function GetSendToDisplayNames() As String
            Try
                ' Returns the stored display-name text unchanged.
                Return _toDisplayNames
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(My.ResourceString.AppName, My.ResourceString.eesn, ex.Message)
            End Try
            Return String.Empty
        End Function
        ''' <summary>
        ''' Gets the comma (,) separated CC display name.
        ''' </summary>
        ''' <returns>Comma (,) separated  CC display name.</returns>
        ''' <remarks> Gets the collection of CC display names available in the constructor separated by comma (,) </remarks>
        Private Function GetCcDisplayNames() As String
            Try

                Return _ccDisplayNames
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Gets the separated cc addresses.
        ''' </summary>
        ''' <returns> Separated cc addresses. </returns>
        ''' <remarks> 
        ''' 1. Add the CC core properites address values to list listCcAddresses
        ''' </remarks>
        Private Function GetCcAddressCollection() As String
            ' Follows the same two-source rule as the To variant: parsed CC addresses with a
            ' trailing ArgumentSeparator each, or else _ccAddresses joined by the Comma resource.
            Dim _ccto As String = String.Empty
            Try
                If Not _mailMessage.CC Is Nothing AndAlso _mailMessage.CC.Count > 0 Then
                    For i As Integer = 0 To (_mailMessage.CC.Count - 1)
                        If (Not String.IsNullOrEmpty(_mailMessage.CC(i).Address)) Then
                            _ccto = _ccto + _mailMessage.CC(i).Address + My.ResourceString.ArgumentSeparator
                        End If
                    Next
                Else
                    _ccto = String.Join(My.ResourceString.Comma, _ccAddresses.ToArray())
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(My.ResourceString.AppName, My.ResourceString.eesm, ex.Message)
            End Try
            Return _ccto
        End Function

        ''' <summary>
        ''' Gets the separated cc hosts.
        ''' </summary>
        ''' <returns> Separated cc hosts. </returns>
        ''' <remarks></remarks>
        Private Function GetCcHosts() As String
            ' Failures are rethrown as a plain Exception carrying only the message, so CCHosts
            ' passes errors to its caller where SendToHosts would log them and return empty.
            Try
                Dim _ccHost As String = String.Empty
                For i As Integer = 0 To (_mailMessage.CC.Count - 1)
                    If (Not String.IsNullOrEmpty(_mailMessage.CC(i).Host)) Then
                        _ccHost = _ccHost + _mailMessage.CC(i).Host + My.ResourceString.ArgumentSeparator
                    End If
                Next
                Return _ccHost
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Gets the separated cc users.
        ''' </summary>
        ''' <returns> Separated cc users. </returns>
        ''' <remarks></remarks>
        Private Function GetCcUsers() As String
            Try
                ' Same shape as GetCcHosts, over the User part of each CC address.
                Dim _ccUsers As String = String.Empty
                For i As Integer = 0 To (_mailMessage.CC.Count - 1)
                    If (Not String.IsNullOrEmpty(_mailMessage.CC(i).User)) Then
                        _ccUsers = _ccUsers + _mailMessage.CC(i).User + My.ResourceString.ArgumentSeparator
                    End If
                Next
                Return _ccUsers
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function
        ''' <summary>
        '''  A message is  contains base mail message and attachments.mail message.
        '''   In Msg file the content of the mail message 
        '''   
        ''' 1. Read the attachment details from the mail message content
        ''' 2. Read the remaining mail body details from the mail message
        ''' </summary>
        ''' <param name="mimeMail"></param>
        ''' <remarks></remarks>
        Private Sub ParseMessage(ByVal mimeMail As StringReader)
            ' The order matters: the header block must be in _mailMessage.Headers before
            ' ParseRemainingmessage can derive addresses and the subject from it.
            Try
                ParseMessageAttachments(mimeMail)
                ParseRemainingmessage(mimeMail)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(My.ResourceString.AppName, My.ResourceString.eesl, ex.Message)
            End Try
        End Sub
        ''' <summary>
        ''' Checks the basic requirements to valid the header value
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Isvalidheadervalue() As Boolean
            Try
                ' Checks the last line recorded by ReadHeaderValue for the FirstColon resource. A
                ' Nothing line throws, and the exception is rethrown.
                If Not _headerValue.Contains(My.ResourceString.FirstColon) Then
                    Return False
                End If
                Return True
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function
        ''' <summary>
        ''' Parses the remaining message 
        ''' </summary>
        ''' <param name="mimeMail"></param>
        ''' <remarks></remarks>
        Private Sub ParseRemainingmessage(ByVal mimeMail As StringReader)
            Dim senderAddresses As String = String.Empty
            Dim ccReceiver As MailAddress
            Dim toReceiver As MailAddress

            Dim Svalue() As String

            ' Each header gets its own Try, so one malformed header does not stop the others. CC
            ' is taken from the header only when no CC address exists yet.
            Try
                If _mailMessage.CC.Count() = 0 Then
                    If Not String.IsNullOrEmpty(_mailMessage.Headers(My.ResourceString.HeaderCc)) Then
                        Svalue = _mailMessage.Headers(My.ResourceString.HeaderCc).Split(","c)
                        For i As Integer = 0 To Svalue.Length - 1
                            If (ValidateEmail(Svalue(i))) Then
                                ccReceiver = New MailAddress(Svalue(i))
                                _mailMessage.CC.Add(ccReceiver)
                            End If
                        Next
                    End If
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(My.ResourceString.AppName, My.ResourceString.eesd, My.ResourceString.HeaderCcName, ex.Message)
            End Try

            Try
                ' To follows the same rule: header values are used only when nothing has filled To
                ' yet.
                If _mailMessage.To.Count() = 0 Then
                    If Not String.IsNullOrEmpty(_mailMessage.Headers(My.ResourceString.HeaderTo)) Then
                        Svalue = _mailMessage.Headers(My.ResourceString.HeaderTo).Split(","c)
                        For i As Integer = 0 To Svalue.Length - 1
                            If (ValidateEmail(Svalue(i))) Then
                                toReceiver = New MailAddress(Svalue(i))
                                _mailMessage.To.Add(toReceiver)
                            End If
                        Next
                    End If
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(My.ResourceString.AppName, My.ResourceString.eesd, My.ResourceString.HeaderToName, ex.Message)
            End Try

            Try
                If _mailMessage.From Is Nothing Then
                    ' The whole From header must pass ValidateEmail as one address. Otherwise From
                    ' stays Nothing, and AssociateFromMailAddress can later fill it from the
                    ' sender streams.
                    If Not String.IsNullOrEmpty(_mailMessage.Headers(My.ResourceString.HeaderFrom)) AndAlso ValidateEmail(_mailMessage.Headers(My.ResourceString.HeaderFrom)) Then
                        _mailMessage.From = New System.Net.Mail.MailAddress(_mailMessage.Headers(My.ResourceString.HeaderFrom).ToString())
                    End If
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(My.ResourceString.AppName, My.ResourceString.eesd, My.ResourceString.HeaderFromName, ex.Message)
            End Try

            ' Add the reply to address from the header values if it is not set

            Try
                If _mailMessage.ReplyTo Is Nothing Then
                    ' As with From, the whole reply-to header must validate as a single address.
                    If Not String.IsNullOrEmpty(_mailMessage.Headers(My.ResourceString.HeaderReplyTo)) AndAlso ValidateEmail(_mailMessage.Headers(My.ResourceString.HeaderReplyTo)) Then
                        _mailMessage.ReplyTo = New System.Net.Mail.MailAddress(_mailMessage.Headers(My.ResourceString.HeaderReplyTo).ToString())
                    End If
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(My.ResourceString.AppName, My.ResourceString.eesd, My.ResourceString.HeaderReplyToName, ex.Message)
            End Try

            Try
                If String.IsNullOrEmpty(_mailMessage.Subject) Then
                    ' GetHeaderValue gives an empty string rather than Nothing when the header is
                    ' absent.
                    _mailMessage.Subject = GetHeaderValue(_mailMessage.Headers, My.ResourceString.HeaderSubject)
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(My.ResourceString.AppName, My.ResourceString.eesd, My.ResourceString.HeaderSubjectName, ex.Message)
            End Try
        End Sub

#Region " Parsing of the header values "
        ''' <summary>
        '''  Checks the header values, if any properties are inside header values.
        ''' </summary>
        ''' <param name="mimemail"> Actual mail data. </param>
        ''' <returns></returns>
        ''' <remarks>
        '''  1.Checks whether the current read lines contains colon(:)
        '''  2.If contains colon and a value follows it, assign the key and value into header variable 
        ''' </remarks>
        Private Function valid(ByRef mimemail As String) As Boolean
            Dim lineValue As String
            Dim strkey As String
            ' With a colon present, the text before the first colon becomes the lowercased key and
            ' the rest, with leading spaces trimmed, becomes the value. Example: Subject:  Hello
            ' stores subject = Hello and sets _key. A line with a key but a blank value still
            ' returns True, but stores nothing and leaves _key unchanged. A Nothing line throws
            ' from Contains.
            If (mimemail.Contains(My.ResourceString.FirstColon)) Then
                strkey = mimemail.Substring(0, mimemail.IndexOf(":"c)).ToLower
                lineValue = mimemail.Substring(mimemail.IndexOf(":"c) + 1)
                If lineValue.TrimStart(" "c).Length > 0 Then
                    _mailMessage.Headers(strkey) = mimemail.Substring(mimemail.IndexOf(":"c) + 1).TrimStart(" "c)
                    _key = strkey
                End If
                Return True
            End If
            Return False
        End Function
#End Region

        ''' <summary>
        '''  Read the attachments from the message
        ''' </summary>
        ''' <param name="mimeMail"></param>
        ''' <remarks></remarks>
        Private Sub ParseMessageAttachments(ByVal mimeMail As StringReader)
            ' Reads one header block from the reader. It skips to the first header line, then
            ' consumes lines until a blank one, folding continuation lines into the previous
            ' header.
            Try
                Dim attachedMessage As New MailMessage()
                Dim attachmentType As ContentType = New ContentType()
                Dim attachmentText As String = String.Empty

                ' Lines before the first line with a colon are discarded. If no line has one,
                ' ReadLine eventually returns Nothing, valid throws, and the Catch below logs the
                ' failure with the file name.
                While _
                    Not valid(mimeMail.ReadLine())
                End While
                ' ReadHeaderValue both stores the line in _headerValue and returns it. A blank
                ' line, or the end of the text (Nothing), ends the header block.
                While _
                    Not String.IsNullOrEmpty(ReadHeaderValue(mimeMail.ReadLine()))
                    ' A line matching the Regexp_1 resource is treated as a continuation. Its
                    ' leading tabs and spaces are trimmed, and it is appended after
                    ' HeaderSeparator to the value already stored under _key. GetHeaderValue
                    ' supplies an empty start when that key holds nothing yet.
                    If System.Text.RegularExpressions.Regex.IsMatch(_headerValue, My.ResourceString.Regexp_1) Then
                        _mailMessage.Headers(_key) = GetHeaderValue(_mailMessage.Headers, _key) + My.ResourceString.HeaderSeparator + _headerValue.TrimStart(ControlChars.Tab, " "c)
                    ElseIf (Isvalidheadervalue()) Then
                        Dim strkey As String
                        Dim lineValue As String
                        ' Uses the same split as valid, but _key is updated even when the value is
                        ' blank, so the continuation lines that follow attach to this header.
                        strkey = _headerValue.Substring(0, _headerValue.IndexOf(":"c)).ToLower
                        lineValue = _headerValue.Substring(_headerValue.IndexOf(":"c) + 1)
                        If lineValue.TrimStart(" "c).Length > 0 Then
                            _mailMessage.Headers(strkey) = _headerValue.Substring(_headerValue.IndexOf(":"c) + 1).TrimStart(" "c)
                        End If
                        _key = strkey
                    Else
                        ' Any other non-blank line without a colon ends header parsing early and
                        ' leaves the rest of the reader unread.
                        Exit Sub
                    End If

                End While
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(My.ResourceString.AppName, My.ResourceString.ePmm, _fileName, ex.Message)
            End Try
        End Sub

        ''' <summary>
        '''  Check the content type 
        ''' </summary>
        ''' <param name="headerKeys"></param>
        ''' <returns>True, if content type value exists in header.</returns>
        ''' <remarks></remarks>
        Public Function ContentTypeExists(ByVal headerKeys As Specialized.NameObjectCollectionBase.KeysCollection) As Boolean

            Try
                ' Compares each key to the ContentType resource exactly and case-sensitively. Keys
                ' stored by the header parser are lowercased, so only a lowercase resource value
                ' can match them.
                For Each headerValue As String In headerKeys
                    If String.Equals(headerValue, My.ResourceString.ContentType) Then
                        Return True
                    End If
                Next
                Return False
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try

        End Function
        ''' <summary>
        '''  Read the actual mail data and set the properties in the mail message properties 
        ''' </summary>
        ''' <param name="multipartBoundary"></param>
        ''' <remarks></remarks>
        Private Sub ReadMailmessage(ByVal multipartBoundary As String, ByVal mailMessageReader As StringReader)


            Dim currentattachmentTextLine As String
            Try
                ' With a boundary, lines are consumed until one whose text, with trailing
                ' whitespace trimmed, contains it; the header block after that line is then
                ' parsed. If the boundary never appears, the reader runs out, TrimEnd on Nothing
                ' throws, and the exception is rethrown.
                If (Not String.IsNullOrEmpty(multipartBoundary)) Then
                    Do
                        currentattachmentTextLine = ReadHeaderValue(mailMessageReader.ReadLine())
                    Loop While Not currentattachmentTextLine.TrimEnd().Contains(multipartBoundary)

                End If
                ParseMessageAttachments(mailMessageReader)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try

        End Sub

#Region " Read the header value of mailmessage "
        ''' <summary>
        ''' Read the header values
        ''' </summary>
        ''' <param name="headerKeycollection"></param>
        ''' <param name="key"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function GetHeaderValue(ByVal headerKeycollection As Specialized.NameValueCollection, ByVal key As String) As String
            Try
                ' Linear scan using invariant, case-insensitive comparison. The first matching
                ' key's value is returned, and an absent key gives an empty string instead of
                ' Nothing.
                For Each temp As String In headerKeycollection.Keys
                    If temp.Equals(key, StringComparison.InvariantCultureIgnoreCase) = True Then
                        Return headerKeycollection.Item(temp)
                    End If
                Next
                Return String.Empty
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        '''   Validate the email address 
        ''' </summary>
        ''' <param name="mailAddress">Email address value.</param>
        ''' <returns>True, if valid string.</returns>
        ''' <remarks></remarks>
        Private Function ValidateEmail(ByVal mailAddress As String) As Boolean
            Try
                ' There are two checks: the smc resource pattern must find a match, and
                ' MailAddress must accept the text. True is returned only when both pass, and a
                ' constructor failure becomes False rather than an exception.
                If (ValidateConstruct(mailAddress)) Then
                    Try
                        Dim temp As New MailAddress(mailAddress)
                        Return True
                    Catch ex As Exception
                        Return False
                    End Try
                End If
                Return False
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function
        ''' <summary>
        ''' Assign the header value 
        ''' </summary>
        ''' <param name="headerValue">Header values.</param>
        ''' <returns>Header values.</returns>
        ''' <remarks></remarks>
        Private Function ReadHeaderValue(ByVal headerValue As String) As String
            Try
                ' Storing the line here lets a While condition read a line and keep it for
                ' Isvalidheadervalue and the continuation branch, all in one step.
                _headerValue = headerValue
                Return _headerValue
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Check the email address 
        ''' </summary>
        ''' <param name="mailAddress"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function ValidateConstruct(ByVal mailAddress As String) As Boolean
            Try
                ' A new Regex is built from the smc resource on every call. A Nothing address
                ' makes Match throw ArgumentNullException, which is rethrown.
                Dim regEx As New Regex(My.ResourceString.smc)
                Dim regMatch As Match = regEx.Match(mailAddress)
                Return regMatch.Success
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

#End Region

        ''' <summary>
        '''  Opens the Msg file
        ''' </summary>
        ''' <param name="stg"></param>
        ''' <param name="statStg"></param>
        ''' <param name="elements"></param>
        ''' <remarks></remarks>
        Private Sub OpenMailMessage(ByVal stg As Storage, ByVal statStg As StatStg, ByVal elements As Storage.StorageElementsCollection)
            ' view holds at most one opened sub-storage at a time. Each attachment or recipient
            ' branch disposes the previous one first, and the Finally disposes the last one.
            Dim view As Storage = Nothing
            Dim strm As OleStorage.Stream = Nothing
            Try
                ' The start and end of parsing are logged with the file name, so any per-element
                ' errors appear between the two entries.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(My.ResourceString.AppName, My.ResourceString.eeomm, My.ResourceString.OpenMailMessageStart, _fileName)
                ' The statStg parameter serves as the loop variable. Each element has its own Try,
                ' so an unreadable stream is logged with its name and type and the loop continues.
                For Each statStg In elements
                    Try
                        ' The encoding is picked per stream from its name: a name ending with the
                        ' EndTwou resource is read as ASCII, and any other as UTF-16
                        ' (Encoding.Unicode). The attachment and recipient branches replace it for
                        ' their inner streams.
                        Dim encoding As System.Text.Encoding = CType(IIf(statStg.Name.EndsWith(My.ResourceString.EndTwou), System.Text.Encoding.ASCII, System.Text.Encoding.Unicode), System.Text.Encoding)
                        ' The branches are tested in order and only the first match runs. When an
                        ' element name fits several prefixes, the earlier test decides where its
                        ' text goes.
                        If (statStg.Name.StartsWith(My.ResourceString.MailMessage)) Then
                            Using inStream As OleStorage.Stream = stg.OpenStream(statStg.Name)
                                Using rdr As New StreamReader(inStream, encoding)
                                    ' The whole stream is read into memory and parsed as header
                                    ' text.
                                    ParseMessage(New StringReader(rdr.ReadToEnd()))
                                    rdr.Close()
                                End Using
                                inStream.Close()
                            End Using
                        ElseIf (statStg.Name.StartsWith(My.ResourceString.SenderMailAddress)) Then
                            Using inStream As OleStorage.Stream = stg.OpenStream(statStg.Name)
                                Using rdr As New StreamReader(inStream, encoding)
                                    ' Surrounding whitespace is trimmed because this text later
                                    ' becomes the address of a MailAddress in
                                    ' AssociateFromMailAddress.
                                    _senderMailAddress = rdr.ReadToEnd().Trim()
                                    rdr.Close()
                                End Using
                                inStream.Close()
                            End Using
                        ElseIf (statStg.Name.StartsWith(My.ResourceString.Sender)) Then
                            Using inStream As OleStorage.Stream = stg.OpenStream(statStg.Name)
                                Using rdr As New StreamReader(inStream, encoding)
                                    _sender = rdr.ReadToEnd().Trim()
                                    rdr.Close()
                                End Using
                                inStream.Close()
                            End Using
                        ElseIf (statStg.Name.StartsWith(My.ResourceString.DisplayNameskey)) Then
                            Using inStream As OleStorage.Stream = stg.OpenStream(statStg.Name)
                                Using rdr As New StreamReader(inStream, encoding)
                                    _senderDisplayName = rdr.ReadToEnd().Trim()
                                    rdr.Close()
                                End Using
                                inStream.Close()
                            End Using
                        ElseIf (statStg.Name.Contains(My.ResourceString.Attachement)) Then

                            ' Disposes the previous sub-storage before view is reused; otherwise
                            ' it would stay open until the Finally.
                            If (Not view Is Nothing) Then
                                view.Dispose()
                                view = Nothing
                            End If
                            view = stg.OpenStorage(statStg.Name)
                            ' Reassigning elements does not disturb the outer For Each, which
                            ' keeps the enumerator it obtained at the start. From here, elements
                            ' lists this attachment storage's children.
                            elements = view.Elements()
                            Dim attachmentFileName As String = String.Empty
                            ' The AttachmentFilenameKey stream is preferred and read as ASCII. The
                            ' attachmelongfilename stream is used only when the first is missing,
                            ' and is read as UTF-16.
                            If (elements.Values.Contains(My.ResourceString.AttachmentFilenameKey)) Then
                                attachmentFileName = My.ResourceString.AttachmentFilenameKey
                                encoding = System.Text.Encoding.ASCII

                            ElseIf (elements.Values.Contains(My.ResourceString.attachmelongfilename)) Then
                                attachmentFileName = My.ResourceString.attachmelongfilename
                                encoding = System.Text.Encoding.Unicode

                            End If
                            ' An attachment storage with neither name stream adds nothing and is
                            ' not counted.
                            If (String.IsNullOrEmpty(attachmentFileName)) Then
                                Continue For
                            End If
                            Using inStream As OleStorage.Stream = view.OpenStream(attachmentFileName)
                                Using rdr As New StreamReader(inStream, encoding)
                                    ' Trailing null characters are stripped before the name and
                                    ' ArgumentSeparator are appended.
                                    _attachments = _attachments + rdr.ReadToEnd().TrimEnd(ControlChars.NullChar) + My.ResourceString.ArgumentSeparator
                                    _attachmentCount = _attachmentCount + 1
                                    rdr.Close()
                                End Using
                                inStream.Close()
                            End Using

                        ElseIf (statStg.Name.Contains(My.ResourceString.RecipientMetaKey)) Then
                            If (Not view Is Nothing) Then
                                view.Dispose()
                                view = Nothing
                            End If
                            ' Each recipient storage is opened in turn and its children are
                            ' walked. Names and addresses accumulate across all recipients.
                            view = stg.OpenStorage(statStg.Name)
                            elements = view.Elements()
                            Dim recipientName As String = String.Empty
                            Dim currentRecipientAddress As String = String.Empty
                            ' Within one recipient storage, recipientName and
                            ' currentRecipientAddress carry over from one child to the next. The
                            ' property stream therefore uses the address read before it in
                            ' enumeration order; if it comes first, an empty address is added.
                            For Each statStgview As StatStg In elements
                                Try
                                    If (statStgview.Name.StartsWith(My.ResourceString.IdRecipientDisplayName)) Then


                                        ' The encoding is chosen per child with the same EndTwou
                                        ' suffix rule as at the top level.
                                        encoding = CType(IIf(statStgview.Name.EndsWith(My.ResourceString.EndTwou), System.Text.Encoding.ASCII, System.Text.Encoding.Unicode), System.Text.Encoding)
                                        Using inStream As OleStorage.Stream = view.OpenStream(statStgview.Name)
                                            Using rdr As New StreamReader(inStream, encoding)
                                                ' Names read here keep any trailing null characters,
                                                ' unlike the top-level string fields.
                                                recipientName = rdr.ReadToEnd()
                                                _recipientNames = _recipientNames + recipientName + My.ResourceString.ArgumentSeparator
                                                rdr.Close()
                                            End Using
                                            inStream.Close()
                                        End Using
                                    ElseIf (statStgview.Name.StartsWith(My.ResourceString.IdRecipientEmailAddress)) Then
                                        encoding = CType(IIf(statStgview.Name.EndsWith(My.ResourceString.EndTwou), System.Text.Encoding.ASCII, System.Text.Encoding.Unicode), System.Text.Encoding)
                                        Using inStream As OleStorage.Stream = view.OpenStream(statStgview.Name)
                                            Using rdr As New StreamReader(inStream, encoding)
                                                currentRecipientAddress = rdr.ReadToEnd()
                                                _recipientAddress = _recipientAddress + currentRecipientAddress + My.ResourceString.ArgumentSeparator
                                                rdr.Close()
                                            End Using
                                            inStream.Close()
                                        End Using

                                    ElseIf (statStgview.Name.StartsWith(My.ResourceString.IdRecipientMetaProperty)) Then ' Recipient lookup
                                        Using inStream As OleStorage.Stream = view.OpenStream(statStgview.Name)
                                            ' The buffer size comes from the element's reported
                                            ' Size and is filled by a single Read call. A Size of
                                            ' 0 gives an empty array, and the parser then loops
                                            ' zero times.
                                            Dim streambytes(CType((statStgview.Size - 1), Int32)) As Byte
                                            inStream.Read(streambytes, 0, streambytes.Length)
                                            inStream.Close()
                                            ' In this overload, recipient property entries start
                                            ' at offset 8.
                                            ParseRecipientPropertyStream(streambytes, recipientName, currentRecipientAddress)
                                        End Using

                                    End If
                                Catch ex As Exception
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(My.ResourceString.AppName, My.ResourceString.eeomm, ex.Message)
                                End Try
                            Next
                        ElseIf (statStg.Name.Contains(My.ResourceString.IdSenderEmailAddress)) Then
                            Using inStream As OleStorage.Stream = stg.OpenStream(statStg.Name)
                                Using rdr As New StreamReader(inStream, encoding)
                                    ' Appends rather than overwrites, following each value with
                                    ' the Comma resource.
                                    _sender = _sender + rdr.ReadToEnd() + My.ResourceString.Comma
                                    rdr.Close()
                                End Using
                                inStream.Close()
                            End Using
                        ElseIf (statStg.Name.StartsWith(My.ResourceString.ToAndPropertyKey)) Then
                            Using inStream As OleStorage.Stream = stg.OpenStream(statStg.Name)
                                Using rdr As New StreamReader(inStream, encoding)
                                    ' Text is appended to any earlier To text. After a Comma
                                    ' resource is added, the number of split parts minus one is
                                    ' the name count. Example: two names joined by the Comma
                                    ' resource, plus the added trailing one, split into three
                                    ' parts with the last one empty, so _toCount becomes 2.
                                    _toDisplayNames = _toDisplayNames + rdr.ReadToEnd.TrimEnd(ControlChars.NullChar)
                                    If Not String.IsNullOrEmpty(_toDisplayNames) Then
                                        _toDisplayNames += My.ResourceString.Comma
                                        Dim ToDisplayNames As String() = Split(_toDisplayNames, My.ResourceString.Comma)
                                        _toCount = ToDisplayNames.Length() - 1


                                    Else
                                        ' An empty stream leaves Nothing rather than an empty
                                        ' string, and SendToDisplayNames passes that on.
                                        _toDisplayNames = Nothing
                                    End If


                                    rdr.Close()
                                End Using
                                inStream.Close()
                            End Using
                        ElseIf (statStg.Name.StartsWith(My.ResourceString.CcNames)) Then
                            Using inStream As OleStorage.Stream = stg.OpenStream(statStg.Name)
                                Using rdr As New StreamReader(inStream, encoding)
                                    ' Unlike the To text, the CC text replaces any earlier value.
                                    ' The count uses the same split-minus-one rule.
                                    _ccDisplayNames = rdr.ReadToEnd.TrimEnd(ControlChars.NullChar)


                                    If Not String.IsNullOrEmpty(_ccDisplayNames) Then
                                        _ccDisplayNames = _ccDisplayNames + My.ResourceString.Comma
                                        Dim ccNameParts As String() = Split(_ccDisplayNames, My.ResourceString.Comma)
                                        _ccCount = ccNameParts.Length() - 1
                                    Else
                                        _ccDisplayNames = Nothing
                                    End If

                                    rdr.Close()
                                End Using
                                inStream.Close()
                            End Using
                        ElseIf (statStg.Name.StartsWith(My.ResourceString.Subject)) Then
                            Using inStream As OleStorage.Stream = stg.OpenStream(statStg.Name)
                                Using rdr As New StreamReader(inStream, encoding)
                                    _subject = rdr.ReadToEnd.TrimEnd(ControlChars.NullChar)
                                    rdr.Close()
                                End Using
                                inStream.Close()
                            End Using
                        ElseIf (statStg.Name.StartsWith(My.ResourceString.Title)) Then
                            Using inStream As OleStorage.Stream = stg.OpenStream(statStg.Name)
                                Using rdr As New StreamReader(inStream, encoding)
                                    _title = rdr.ReadToEnd.TrimEnd(ControlChars.NullChar)
                                    rdr.Close()
                                End Using
                                inStream.Close()
                            End Using
                        ElseIf (statStg.Name.StartsWith(My.ResourceString.Body)) Then
                            Using inStream As OleStorage.Stream = stg.OpenStream(statStg.Name)
                                Using rdr As New StreamReader(inStream, encoding)
                                    _body = rdr.ReadToEnd.TrimEnd(ControlChars.NullChar)
                                    rdr.Close()
                                End Using
                                inStream.Close()
                            End Using
                        ElseIf (statStg.Name.StartsWith(My.ResourceString.HtmlBody)) Then
                            Using inStream As OleStorage.Stream = stg.OpenStream(statStg.Name)
                                Using rdr As New StreamReader(inStream, encoding)
                                    ' Body and HtmlBody write the same field, so the later stream
                                    ' in enumeration order wins.
                                    _body = rdr.ReadToEnd.TrimEnd(ControlChars.NullChar)
                                    rdr.Close()
                                End Using
                                inStream.Close()
                            End Using
                        ElseIf (statStg.Name.StartsWith(My.ResourceString.IdRecipientMetaProperty)) Then
                            Using inStream As OleStorage.Stream = stg.OpenStream(statStg.Name)
                                Dim streambytes(CType((statStg.Size - 1), Int32)) As Byte
                                inStream.Read(streambytes, 0, streambytes.Length)
                                inStream.Close()
                                ' Entries of the top-level property stream are read from offset
                                ' 32. Only PT_SYSTIME entries are used, and they fill the four
                                ' time fields. The returned value is ignored.
                                ParseRecipientPropertyStream(streambytes, 32)
                            End Using
                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(My.ResourceString.AppName, My.ResourceString.eeomm, statStg.Name, statStg.Type, ex.Message)
                    End Try
                Next

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(My.ResourceString.AppName, My.ResourceString.eeomm, ex.Message)
            Finally
                ' Releases the last sub-storage opened by an attachment or recipient branch. The
                ' root storage is disposed by the constructor.
                If (Not view Is Nothing) Then
                    view.Dispose()
                End If
                ErrorLog.ActiveErrorLogWriter.WriteToLog(My.ResourceString.AppName, My.ResourceString.eeomm, My.ResourceString.OpenMailMessageEnd, _fileName)
            End Try
        End Sub

#Region "ParseRecipientpropertystream  method overload  for different use"

        ''' <summary>
        ''' Walks a recipient property stream in 16-byte entries from offset 8. It routes the
        ''' recipient's address to _toAddresses or _ccAddresses according to the recipient-type
        ''' value.
        ''' </summary>
        Private Sub ParseRecipientPropertyStream(ByVal streamContent() As Byte, ByVal recipientName As String, ByVal recipientEmail As String)
            Dim counter As Integer
            Dim propertyType As UInt16
            Dim nByteArray() As Byte
            Dim sPropertyType As String
            Try
                ' In each entry, bytes 0-1 are the property type as a little-endian UInt16, bytes
                ' 2-3 form the hex code compared with resource names, and bytes 8 onward hold the
                ' value.
                For counter = 8 To streamContent.Length - 1 Step 16
                    ' Each entry has its own Try, so a short final entry whose reads run past the
                    ' array is only logged.
                    Try
                        propertyType = BitConverter.ToUInt16(streamContent, counter)

                        ' The two code bytes are reversed before formatting, so the hex reads
                        ' most-significant first. For example, 0x34 at +2 and 0x12 at +3 give
                        ' 12-34 from BitConverter.ToString, and the dash resource is then stripped
                        ' before the comparison.
                        nByteArray = New Byte(1) {}
                        nByteArray(0) = streamContent(counter + 3)
                        nByteArray(1) = streamContent(counter + 2)
                        sPropertyType = BitConverter.ToString(nByteArray).Replace(My.ResourceString.dash, "")

                        Select Case sPropertyType
                            Case My.ResourceString.RecipientType
                                Try
                                    If (propertyType = PT_LONG) Then
                                        ' The Int32 at entry offset 8 is the recipient type. A
                                        ' value of 1 adds the address to To and 2 adds it to CC;
                                        ' any other value is logged with the address and skipped.
                                        Select Case BitConverter.ToInt32(streamContent, counter + 8)
                                            Case 1
                                                ' To recipient type
                                                _toAddresses.Add(recipientEmail)
                                            Case 2
                                                ' CC recipient type
                                                _ccAddresses.Add(recipientEmail)
                                            Case Else
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog(My.ResourceString.AppName, My.ResourceString.eeqv, My.ResourceString.rstfoup, sPropertyType, My.ResourceString.arpn, recipientEmail)
                                        End Select
                                    End If
                                Catch ex As Exception
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(My.ResourceString.AppName, My.ResourceString.eeqv, My.ResourceString.rstfoup, sPropertyType, ex.Message)
                                End Try

                        End Select
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(My.ResourceString.AppName, My.ResourceString.eeqv, My.ResourceString.rstfoup, ex.Message)
                    End Try
                Next
            Catch ex2 As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(My.ResourceString.AppName, My.ResourceString.eeqv, ex2.Message)
            End Try

        End Sub

        ''' <summary>
        ''' Uses the same 16-byte entry walk from an offset given by the caller, matching PT_SYSTIME
        ''' entries against four time codes named by resources.
        ''' </summary>
        Private Function ParseRecipientPropertyStream(ByVal streamContent() As Byte, ByVal startIndex As Integer)
            Dim counter As Integer

            Dim propertyType As UInt16
            Dim nByteArray() As Byte
            Dim sPropertyType As String

            Try

                For counter = startIndex To streamContent.Length - 1 Step 16
                    Try
                        propertyType = BitConverter.ToUInt16(streamContent, counter)
                        nByteArray = New Byte(1) {}
                        nByteArray(0) = streamContent(counter + 3)
                        nByteArray(1) = streamContent(counter + 2)
                        sPropertyType = BitConverter.ToString(nByteArray).Replace(My.ResourceString.dash, "")
                        ' Switches on the numeric type first, so an entry whose code matches but
                        ' whose type is not PT_SYSTIME is ignored.
                        Select Case propertyType
                            Case PT_SYSTIME
                                Select Case sPropertyType
                                    Case My.ResourceString.PidTagMessageSubmitTime
                                        ' The Int64 at entry offset 8 is a FILETIME. FromFileTime
                                        ' converts it to local time, and the resulting Date is
                                        ' stored as text in the field.
                                        _messageSubmitTime = DateTime.FromFileTime(BitConverter.ToInt64(streamContent, counter + 8))
                                    Case My.ResourceString.PidTagMessageDeliveryTime
                                        _messageDeliveryTime = DateTime.FromFileTime(BitConverter.ToInt64(streamContent, counter + 8))
                                    Case My.ResourceString.PidTagCreationTime
                                        _messageCreationTime = DateTime.FromFileTime(BitConverter.ToInt64(streamContent, counter + 8))
                                    Case My.ResourceString.PidTagLastModificationTime
                                        _messageLastModificationTime = DateTime.FromFileTime(BitConverter.ToInt64(streamContent, counter + 8))
                                End Select
                        End Select
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(My.ResourceString.AppName, My.ResourceString.eeqv, My.ResourceString.rstfoup, ex.Message)
                    End Try

                Next
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(My.ResourceString.AppName, My.ResourceString.eeqv, ex.Message)
            End Try

            ' The result is always String.Empty; the useful output is left in the time fields.
            Return String.Empty
        End Function

#End Region

        ''' <summary>
        '''  When application knows to parse the byte stream of the PT_SYSTIME it uses this method.
        ''' </summary>
        ''' <param name="dateBytes">Byte array - Array of bytes for stream property</param>
        ''' <returns>System.DateTime value.</returns>
        ''' <remarks>PT_SYSTIME property is always in Coordinated Universal Time (UTC). No conversion needs to be performed on the property value.  
        ''' This method parses the stream of bytes of PT_SYSTIME property.
        ''' This emthod uses the ComTypes.FILETIME data type available in .Net 2.0 to combine the Low word and high word of the DateTimeStamp
        ''' Method uses data types provided in .NET framework 2.0 and above.
        '''</remarks>
        Public Shared Function GetUtcTimeFromBytes(ByVal dateBytes() As Byte) As Date

            ' Rebuilds a 64-bit FILETIME from eight little-endian bytes and converts it to a UTC
            ' Date with no local-time adjustment.
            Dim retVal As Date = Nothing
            'compare bytes, with low byte of stream as first, so little endian order
            Dim dwYear As Integer = BitConverter.ToInt32(dateBytes, 0)
            ' The high word is assembled from bytes 4 to 7, least significant first, by nested
            ' multiplication by 256.
            Dim dwHigh As Integer = dateBytes(4) + 256 * (dateBytes(5) + 256 * (dateBytes(6) + 256 * dateBytes(7)))

            Dim ft As New System.Runtime.InteropServices.ComTypes.FILETIME
            ft.dwLowDateTime = dwYear
            ft.dwHighDateTime = dwHigh

            ' The low word is masked with &HFFFFFFFFL so that a negative Int32 counts as unsigned.
            ' Bytes FF FF FF FF give dwYear = -1, which widens to -1 and masks to 4294967295. The
            ' high word, shifted left 32 bits, is then added.
            Dim tick_sum As Int64 = (CType(ft.dwHighDateTime, Int64) << 32) + (CType(ft.dwLowDateTime, Int64) And &HFFFFFFFFL)

            ' FromFileTimeUtc throws ArgumentOutOfRangeException for negative or too-large tick
            ' counts, and nothing here catches it.
            retVal = Date.FromFileTimeUtc(tick_sum)

            Return retVal
        End Function
        'Description:
        '   Condition to check the given string is valid or not.
        'Params:
        '   value:  string value to validate.
        'Return:
        '   true    : if value is valid. 
        ' false   : if value is not valid
        Private Function ValidString(ByVal value As String) As Boolean
            Try
                ' Lowercases the value and converts it to Boolean with CType. Text that converts
                ' to True returns True. Text that converts to False reaches the end of the
                ' function and returns the default False. Text that cannot convert, or Nothing,
                ' throws and returns False from the Catch.
                If CType(value.ToLower, Boolean) = True Then
                    Return True
                End If
            Catch
                Return False
            End Try
        End Function

    End Class

End Namespace
