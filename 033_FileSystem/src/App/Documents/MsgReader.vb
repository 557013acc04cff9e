' Reads a message stored as an OLE structured-storage file and exposes its sender, recipients,
' subject, body, attachment names, times and transport headers as read-only properties. All
' parsing runs once in the constructor: StructuredStorageRetriver walks the root storage elements,
' reads text streams into fields, opens attachment and recipient substorages, and hands binary
' property streams to Getrecipienttype and Getpropvalue. A header stream is parsed line by line
' into msg.Headers, after which getheader copies To, CC, From, ReplyTo and Subject from those
' headers into msg. Properties afterwards read either the plain fields or msg, and most failures
' are logged, leaving the affected values empty.
Imports System.Net.Mail
Imports System.Net.Mime
Imports System.Text
Imports FileSystem.OleStorage
Imports Pelvera.Windows.Application.Logging

Namespace App.Documents
Friend Class MsgReader
    ''' <summary>
    ''' Serves as a container rather than a message to send: parsed headers go into its Headers
    ''' collection and header-derived addresses into To, CC, From and ReplyTo.
    ''' </summary>
    Private msg As MailMessage = New MailMessage
    ''' <summary>
    ''' Holds the line most recently read through ReadHeader; ReadMessageHeaders and
    ''' Isvalidheadervalue both inspect this shared field, so the order of ReadHeader calls matters.
    ''' </summary>
    Private header As String = String.Empty
    ''' <summary>
    ''' Lowercased name of the last header that had a value; continuation lines in
    ''' ReadMessageHeaders are appended to this header.
    ''' </summary>
    Private HeaderName As String = String.Empty
    ''' <summary>
    ''' Grows by one entry, plus the LookupText651 separator, for each matching name stream found in
    ''' a recipient substorage.
    ''' </summary>
    Private RecipientNamesText As String = String.Empty
    Private SubjectText As String = String.Empty
    Private BodyText As String = String.Empty
    Private SenderName As String = String.Empty
    Private SendToNames As String = String.Empty
    Private CCNames As String = String.Empty
    ''' <summary>
    ''' Incremented once per attachment substorage whose name stream was read, so it can be lower
    ''' than the number of attachment substorages when a substorage has neither expected entry.
    ''' </summary>
    Private Attachcount As Integer = 0
    Private AttachmentNameList As String = String.Empty
    Private Recipient As String = String.Empty
    ''' <summary>
    ''' Counts derived in StructuredStorageRetriver from the display-name streams, not from msg.To
    ''' or msg.CC, so they can differ from SendTo.Count and CC.Count.
    ''' </summary>
    Private noofsendto As Integer = 0
    Private noofcc As Integer = 0
    Private TitleText As String = String.Empty
    Private ReceivedFilename As String = String.Empty
    Private Profile As String = String.Empty
    Private FromAddress1 As String = String.Empty
    Private FromName As String = String.Empty
    ''' <summary>
    ''' The four time fields hold DateTime values converted with CStr after DateTime.FromFileTime,
    ''' so they are local times formatted in the current culture, or empty when no matching property
    ''' entry was found.
    ''' </summary>
    Private CreationTime As String = String.Empty
    Private LastModificationTime As String = String.Empty
    Private SubmitTime As String = String.Empty
    Private DeliveryTime As String = String.Empty
    ''' <summary>
    ''' Raw recipient address strings sorted by Getrecipienttype; SendToAddresses1 and CCAddresses1
    ''' fall back to these when no To or CC header was parsed.
    ''' </summary>
    Private Sendtoarray As List(Of String) = New List(Of String)
    Private CCarray As List(Of String) = New List(Of String)
    ''' <summary>
    ''' Of these type codes the shown code compares only PT_LONG (in Getrecipienttype) and
    ''' PT_SYSTIME (in Getpropvalue) against the type read from a property entry.
    ''' </summary>
    Private PT_UNSPECIFIED As UShort = 0
    Private PT_NULL As UShort = 1
    Private PT_I2 As UShort = 2
    Private PT_LONG As UShort = 3
    Private PT_R4 As UShort = 4
    Private PT_DOUBLE As UShort = 5
    Private PT_CURRENCY As UShort = 6
    Private PT_APPTIME As UShort = 7
    Private PT_ERROR As UShort = 10
    Private PT_BOOLEAN As UShort = 11
    Private PT_OBJECT As UShort = 13
    Private PT_I8 As UShort = 20
    Private PT_STRING8 As UShort = 30
    Private PT_UNICODE As UShort = 31
    Private PT_SYSTIME As UShort = 64
    Private PT_CLSID As UShort = 72
    Private PT_BINARY As UShort = 258

    ''' <summary>
    ''' Initializes a new instance of class.
    ''' </summary>
    ''' <param name="Filename">The .msg file name.</param>
    Public Sub New(ByVal Filename As String)
        ' Everything is read here; if opening or walking the storage throws, the error is logged
        ' and every field keeps its initial empty or zero value, so the properties return empty
        ' results instead of failing.
        Try
            ReceivedFilename = Filename
            ' The storage is opened in exclusive share mode and disposed at the end of the Using
            ' block, so the file is released before the constructor returns.
            Using structuredStorage As New Storage(Filename, Storage.Modes.ShareExclusive)
                Dim storageElementsCollection As Storage.StorageElementsCollection = Nothing
                Dim information As New StatStg()
                storageElementsCollection = structuredStorage.Elements()
                ' An empty root storage skips parsing entirely; the fresh StatStg is only a loop
                ' variable for StructuredStorageRetriver and its initial content is overwritten.
                If storageElementsCollection.Count > 0 Then
                    StructuredStorageRetriver(structuredStorage, information, storageElementsCollection)
                End If
            End Using
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText636(), StringTable.LookupText616(), ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Builds msg.From from the stream values only when no From header was parsed, so a header
    ''' address wins over the stream address; a call after msg.From is set changes nothing.
    ''' </summary>
    Private Sub EnsureFromAddress()
        Try
            ' When FromAddress1 fails MailAddress validation the exception is logged and msg.From
            ' stays Nothing, so callers fall back to their own defaults.
            If msg.From Is Nothing AndAlso Not String.IsNullOrEmpty(FromAddress1) Then
                If String.IsNullOrEmpty(FromName) Then
                    msg.From = New MailAddress(FromAddress1)
                Else
                    msg.From = New MailAddress(FromAddress1, FromName)
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText636(), StringTable.LookupText693(), FromAddress1, FromName, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Gets the From address from the message.
    ''' </summary>
    ''' <value>Contains the return string.</value>
    Public ReadOnly Property FromAddress As String
        Get
            ' Prefers the validated msg.From address; when construction failed, the raw trimmed
            ' FromAddress1 text is returned, and String.Empty when neither exists.
            Try
                EnsureFromAddress()
                If msg.From IsNot Nothing Then
                    Return msg.From.Address
                ElseIf Not String.IsNullOrEmpty(FromAddress1) Then
                    Return FromAddress1
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText636(), StringTable.LookupText323(), ex.Message)
            End Try
            Return String.Empty
        End Get
    End Property
    ''' <summary>
    ''' Gets the Display name of the From address from the message.
    ''' </summary>
    ''' <value>Contains the return string.</value>
    Public ReadOnly Property FromDisplayName As String
        Get
            ' Falls back to SenderName when the parsed address has no display name, but returns
            ' String.Empty when no From address could be built at all, even if SenderName is set.
            Try
                EnsureFromAddress()
                If msg.From IsNot Nothing Then
                    If String.IsNullOrEmpty(msg.From.DisplayName) Then
                        Return SenderName
                    Else
                        Return msg.From.DisplayName
                    End If
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText636(), StringTable.LookupText324(), ex.Message)
            End Try
            Return String.Empty
        End Get
    End Property
    ''' <summary>
    ''' Gets the From address host from the message.
    ''' </summary>
    ''' <value>Contains the return string.</value>
    Public ReadOnly Property FromHost As String
        Get
            Try
                EnsureFromAddress()
                If msg.From IsNot Nothing Then
                    Return msg.From.Host
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText636(), StringTable.LookupText325(), ex.Message)
            End Try
            Return String.Empty
        End Get
    End Property
    ''' <summary>
    ''' Gets the From address User from the message.
    ''' </summary>
    ''' <value>Contains the return string.</value>
    Public ReadOnly Property FromUser As String
        Get
            Try
                EnsureFromAddress()
                If msg.From IsNot Nothing Then
                    Return msg.From.User
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText636(), StringTable.LookupText326(), ex.Message)
            End Try
            Return String.Empty
        End Get
    End Property
    ''' <summary>
    ''' Gets Subject of the message.
    ''' </summary>
    ''' <value>Contains the return string.</value>
    Public ReadOnly Property Subject As String
        Get
            ' Returns the subject read from the storage stream, not msg.Subject, which getheader
            ' fills from the header block and which no shown property exposes.
            Return SubjectText
        End Get
    End Property
    ''' <summary>
    ''' Gets Title of the message.
    ''' </summary>
    ''' <value>Contains the return string.</value>
    Public ReadOnly Property Title As String
        Get
            Return TitleText
        End Get
    End Property
    ''' <summary>
    ''' Gets Sender of the Message.
    ''' </summary>
    ''' <value>Contains the Return string.</value>
    Public ReadOnly Property Sender As String
        Get
            ' SenderName may have been set from one stream and then appended to from another, so
            ' its value depends on the order in which the storage elements were enumerated.
            Return SenderName
        End Get
    End Property
    ''' <summary>
    ''' Gets the Reply To address of the message.
    ''' </summary>
    ''' <value>Contains the Return string.</value>
    Public ReadOnly Property ReplyToAddress As String
        Get
            ' msg.ReplyTo is set only in getheader from a header that passes IsvalidEmail, so
            ' these four properties are empty for messages without such a header.
            Try
                If msg.ReplyTo IsNot Nothing Then
                    Return msg.ReplyTo.Address
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText636(), StringTable.LookupText332(), ex.Message)
            End Try
            Return String.Empty
        End Get
    End Property
    ''' <summary>
    ''' Gets the Display Name of the Reply To address from the message.
    ''' </summary>
    ''' <value>Contains the Return string.</value>
    Public ReadOnly Property ReplyToDisplayName As String
        Get
            Try
                If msg.ReplyTo IsNot Nothing Then
                    Return msg.ReplyTo.DisplayName
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText636(), StringTable.LookupText333(), ex.Message)
            End Try
            Return String.Empty
        End Get
    End Property
    ''' <summary>
    ''' Gets the Reply To Address host from the Message.
    ''' </summary>
    ''' <value>Contains the Return string.</value>
    Public ReadOnly Property ReplyToHost As String
        Get
            Try
                If msg.ReplyTo IsNot Nothing Then
                    Return msg.ReplyTo.Host
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText636(), StringTable.LookupText334(), ex.Message)
            End Try
            Return String.Empty
        End Get
    End Property
    ''' <summary>
    ''' Gets the Reply To Address user from the message.
    ''' </summary>
    ''' <value>Contains the Return string.</value>
    Public ReadOnly Property ReplyToUser As String
        Get
            Try
                If msg.ReplyTo IsNot Nothing Then
                    Return msg.ReplyTo.User
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText636(), StringTable.LookupText335(), ex.Message)
            End Try
            Return String.Empty
        End Get
    End Property
    ''' <summary>
    ''' Gets or Sets the Bodytext of the message.
    ''' </summary>
    ''' <value>The Bodytext of the message.</value>
    Public Property Body As String
        Get
            ' BodyText is written by two different stream prefixes in StructuredStorageRetriver;
            ' whichever of those streams is enumerated last provides the value.
            Return BodyText
        End Get
        Set(value As String)
            'not implemented
        End Set
    End Property
    ''' <summary>
    ''' Gets the total number of elements in the sendto collection.
    ''' </summary>
    ''' <returns>The total number of elements in the sendto</returns>
    Public ReadOnly Property SendToCount As Integer
        Get
            ' Equals the number of names in the display-name stream, found by splitting on the
            ' LookupText657 separator.
            Return noofsendto
        End Get
    End Property
    ''' <summary>
    ''' Gets the total number of elements in the cc collection.
    ''' </summary>
    ''' <returns>The total number of elements in the cc</returns>
    Public ReadOnly Property ccCount As Integer
        Get
            Return noofcc
        End Get
    End Property
    ''' <summary>
    ''' Gets all the "To" recepients of the message.
    ''' </summary>
    ''' <value>collection of "To" recepients in the message.</value>
    Public ReadOnly Property SendTo As MailAddressCollection
        Get
            ' Exposes the live collection of msg, which holds only addresses parsed from the To
            ' header; recipients found in the storage only reach SendToAddresses through
            ' Sendtoarray.
            Return msg.To
        End Get
    End Property
    ''' <summary>
    ''' Gets the Display names of all the "To" recepients of the message.
    ''' </summary>
    ''' <value>gets string contains Display names of the "To" recepients</value>
    Public ReadOnly Property SendToDisplayNames As String
        Get
            ' May return Nothing rather than an empty string when the display-name stream was
            ' present but empty, because StructuredStorageRetriver stores Nothing in that case.
            Return _DisplayToname()
        End Get
    End Property
    ''' <summary>
    ''' Gets the Addresses of all the "To" recepients of the message.
    ''' </summary>
    ''' <value>gets string contains Address of the "To" recepients</value>
    Public ReadOnly Property SendToAddresses As String
        Get
            Return SendToAddresses1()
        End Get
    End Property
    ''' <summary>
    ''' Gets the Hosts of all the "To" recepients of the message.
    ''' </summary>
    ''' <value>gets string contains Hosts of the "To" recepients</value>
    Public ReadOnly Property SendToHosts As String
        Get
            Return SendToHosts1()
        End Get
    End Property
    ''' <summary>
    ''' Gets the Users of all the "To" recepients of the message.
    ''' </summary>
    ''' <value>gets string contains Users of the "To" recepients</value>
    Public ReadOnly Property SendToUsers As String
        Get
            Return SendToUsers1()
        End Get
    End Property
    ''' <summary>
    ''' Gets all the "CC" recepients of the message.
    ''' </summary>
    ''' <value>collection of "CC" recepients in the message.</value>
    Public ReadOnly Property CC As MailAddressCollection
        Get
            Return msg.CC
        End Get
    End Property
    ''' <summary>
    ''' Gets the Display names of all the "CC" recepients of the message.
    ''' </summary>
    ''' <value>gets string contains Display names of the "CC" recepients</value>
    Public ReadOnly Property CCDisplayNames As String
        Get
            Return CCDisplayNames1()
        End Get
    End Property
    ''' <summary>
    ''' Gets the Addresses of all the "CC" recepients of the message.
    ''' </summary>
    ''' <value>gets string contains Address of the "CC" recepients</value>
    Public ReadOnly Property CCAddresses As String
        Get
            Return CCAddresses1()
        End Get
    End Property
    ''' <summary>
    ''' Gets the Hosts of all the "CC" recepients of the message.
    ''' </summary>
    ''' <value>gets string contains Hosts of the "CC" recepients</value>
    Public ReadOnly Property CCHosts As String
        Get
            Return CCHosts1()
        End Get
    End Property
    ''' <summary>
    ''' Gets the Users of all the "CC" recepients of the message.
    ''' </summary>
    ''' <value>gets string contains Users of the "CC" recepients</value>
    Public ReadOnly Property CCUsers As String
        Get
            Return CCUsers1()
        End Get
    End Property
    ''' <summary>
    '''Gets the names of the Recipients of the messages.
    ''' </summary>
    ''' <value>Contains the Return string.</value>
    Public ReadOnly Property RecipientNames As String
        Get
            ' Entries are joined with LookupText651 and keep a trailing separator, one entry per
            ' recipient name stream read.
            Return RecipientNamesText
        End Get
    End Property
    ''' <summary>
    ''' Gets the Addresses of the Recipients of the messages.
    ''' </summary>
    ''' <value>Contains the Return string.</value>
    Public ReadOnly Property RecipientAddress As String
        Get
            Return Recipient
        End Get
    End Property
    ''' <summary>
    ''' Gets the total number of attachments in the message.
    ''' </summary>
    ''' <returns>The total number of  attachments</returns>
    Public ReadOnly Property AttachmentCount As Integer
        Get
            Return Attachcount
        End Get
    End Property
    ''' <summary>
    ''' Gets the names of all the attachments in the message.
    ''' </summary>
    ''' <value>collection of attachment names in the message.</value>
    Public ReadOnly Property AttachmentNames As String
        Get
            ' Each attachment name is trimmed of trailing null characters and followed by the
            ' LookupText651 separator, including the last one.
            Return AttachmentNameList
        End Get
    End Property
    ''' <summary>
    ''' Gets the headers in the message.
    ''' </summary>
    ''' <returns>A header collection in the message.</returns>
    Public ReadOnly Property HeadersCount As Integer
        Get
            ' Counts distinct header names stored in msg.Headers; repeated headers were
            ' overwritten during parsing and count once.
            Return msg.Headers.Count
        End Get
    End Property
    ''' <summary>
    ''' Gets the Contentclass in the message, if the message does not contain Contentclasss it returns null.
    ''' </summary>
    ''' <value>string which contains contentclass of the message.</value>
    Public ReadOnly Property ContentClass As String
        Get
            ' NameValueCollection.Get returns Nothing when the key is absent, so each
            ' header-backed property yields Nothing for headers the message did not carry.
            Return msg.Headers.Get(StringTable.LookupText692())
        End Get
    End Property
    ''' <summary>
    ''' Gets the Returnpath in the message, if the message does not contain Returnpath it returns null.
    ''' </summary>
    ''' <value>string which contains Returnpath of the message.</value>
    Public ReadOnly Property Returnpath As String
        Get
            Return msg.Headers.Get(StringTable.LookupText691())
        End Get
    End Property
    ''' <summary>
    ''' Gets the received in the message, if the message does not contain Details it returns null.
    ''' </summary>
    ''' <value>string which contains received details of the message.</value>
    Public ReadOnly Property Received As String
        Get
            Return msg.Headers.Get(StringTable.LookupText690())
        End Get
    End Property
    ''' <summary>
    ''' Gets the date in the message, if the message does not contain date it returns null.
    ''' </summary>
    ''' <value>string which contains date of the message.</value>
    Public ReadOnly Property DateHeader As String
        Get
            Return msg.Headers.Get(StringTable.LookupText255())
        End Get
    End Property
    ''' <summary>
    ''' Gets the MessageSubmittime in the message.
    ''' </summary>
    ''' <value>string which contains MessageSubmittime details of the message.</value>
    Public ReadOnly Property MessageSubmitTime As String
        Get
            ' Filled by Getpropvalue from the root property stream; empty when the stream was
            ' absent or held no matching time entry.
            Return SubmitTime
        End Get
    End Property
    ''' <summary>
    ''' Gets the MessageDeliveryTime in the message, if the message does not contain Details it returns null.
    ''' </summary>
    ''' <value>string which contains MessageDeliveryTime details of the message.</value>
    Public ReadOnly Property MessageDeliveryTime As String
        Get
            Return DeliveryTime
        End Get
    End Property
    ''' <summary>
    ''' Gets the MessageCreationTime in the message, if the message does not contain Details it returns null.
    ''' </summary>
    ''' <value>string which contains MessageCreationTime details of the message.</value>
    Public ReadOnly Property MessageCreationTime As String
        Get
            Return CreationTime
        End Get
    End Property
    ''' <summary>
    ''' Gets the MessageLastModificationTime in the message.
    ''' </summary>
    ''' <value>string which contains MessageLastModificationTime details of the message.</value>
    Public ReadOnly Property MessageLastModificationTime As String
        Get
            Return LastModificationTime
        End Get
    End Property
    ''' <summary>
    ''' Gets the MessageID in the message, if the message does not contain MessageID it returns null.
    ''' </summary>
    ''' <value>string which contains MessageID of the message.</value>
    Public ReadOnly Property MessageID As String
        Get
            Return msg.Headers.Get(StringTable.LookupText689())
        End Get
    End Property

    ''' <summary>
    ''' Gets the MimieVersion in the message, if the message does not contain Details it returns null.
    ''' </summary>
    ''' <value>string which contains Details of the message.</value>
    Public ReadOnly Property MimieVersion As String
        Get
            Return msg.Headers.Get(StringTable.LookupText688())
        End Get
    End Property
    ''' <summary>
    ''' Gets the ThreadIndex in the message, if the message does not contain ThreadIndex it returns null.
    ''' </summary>
    ''' <value>string which contains ThreadIndex of the message.</value>
    Public ReadOnly Property ThreadIndex As String
        Get
            Return msg.Headers.Get(StringTable.LookupText687())
        End Get
    End Property
    ''' <summary>
    ''' Gets the HasAttachment of the message, if the message does not contain HasAttachement it returns null.
    ''' </summary>
    ''' <value>string contains HasAttachement of the Message.</value>
    Public ReadOnly Property HasAttachment As String
        Get
            Return msg.Headers.Get(StringTable.LookupText686())
        End Get
    End Property
    ''' <summary>
    ''' Gets the Xmimeole of the message,if the message does not contain Xmimeole it returns null.
    ''' </summary>
    ''' <value>string contains Xmimeole of the Message.</value>
    Public ReadOnly Property Xmimeole As String
        Get
            Return msg.Headers.Get(StringTable.LookupText685())
        End Get
    End Property

    ''' <summary>
    ''' Uses header-parsed To addresses when any exist, each followed by LookupText651 (so the
    ''' result ends with a separator), otherwise joins the storage-derived Sendtoarray with
    ''' LookupText657 and no trailing separator.
    ''' </summary>
    Private Function SendToAddresses1() As String
        Dim SendToaddress As String = String.Empty
        Try
            If msg.To IsNot Nothing AndAlso msg.To.Count > 0 Then
                For i As Integer = 0 To msg.To.Count - 1
                    If Not String.IsNullOrEmpty(msg.To(i).Address) Then
                        SendToaddress += (msg.To(i).Address + StringTable.LookupText651())
                    End If
                Next
            Else
                ' With no To header and no recipient of type 1, Sendtoarray is empty and
                ' String.Join returns String.Empty.
                SendToaddress = String.Join(StringTable.LookupText657(), Sendtoarray.ToArray())
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText636(), StringTable.LookupText684(), ex.Message)
        End Try
        Return SendToaddress
    End Function
    ''' <summary>
    ''' Reads only msg.To, with no fallback to Sendtoarray, so it returns String.Empty for messages
    ''' whose recipients came only from the storage; any failure is logged and yields String.Empty.
    ''' </summary>
    Private Function SendToHosts1() As String
        Dim ToHost As String = Nothing
        Dim result As String = String.Empty
        Try
            result = String.Empty
            For i As Integer = 0 To msg.To.Count - 1
                If Not String.IsNullOrEmpty(msg.To(i).Host) Then
                    result += (msg.To(i).Host + StringTable.LookupText651())
                End If
            Next
            ToHost = result
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText636(), StringTable.LookupText683(), ex.Message)
            Return String.Empty
        End Try
        Return ToHost
    End Function
    ''' <summary>
    ''' Same pattern as SendToHosts1 but collects the local part of each To address.
    ''' </summary>
    Private Function SendToUsers1() As String
        Dim ToUser As String = Nothing
        Dim result As String = String.Empty
        Try
            result = String.Empty
            For i As Integer = 0 To msg.To.Count - 1
                If Not String.IsNullOrEmpty(msg.To(i).User) Then
                    result += (msg.To(i).User + StringTable.LookupText651())
                End If
            Next
            ToUser = result
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText636(), StringTable.LookupText682(), ex.Message)
            Return String.Empty
        End Try
        Return ToUser
    End Function
    ''' <summary>
    ''' Returns the stored field directly; the Try cannot change the result beyond the field's
    ''' value, which may be Nothing.
    ''' </summary>
    Private Function _DisplayToname() As String
        Try
            Return SendToNames
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText636(), StringTable.LookupText681(), ex.Message)
        End Try
        Return String.Empty
    End Function
    ''' <summary>
    ''' Unlike the To counterparts, the CC helpers rethrow failures as a plain Exception carrying
    ''' only the original message, so callers of the CC properties can see exceptions.
    ''' </summary>
    Private Function CCDisplayNames1() As String
        Try
            Return CCNames
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Mirrors SendToAddresses1 for CC: header-parsed addresses with trailing LookupText651
    ''' separators, otherwise CCarray joined with LookupText657.
    ''' </summary>
    Private Function CCAddresses1() As String
        Dim ccaddress As String = String.Empty
        Try
            If msg.CC IsNot Nothing AndAlso msg.CC.Count > 0 Then
                For i As Integer = 0 To msg.CC.Count - 1
                    If Not String.IsNullOrEmpty(msg.CC(i).Address) Then
                        ccaddress += (msg.CC(i).Address + StringTable.LookupText651())
                    End If
                Next
            Else
                ccaddress = String.Join(StringTable.LookupText657(), CCarray.ToArray())
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText636(), StringTable.LookupText680(), ex.Message)
        End Try
        Return ccaddress
    End Function
    ''' <summary>
    ''' Reads only msg.CC, so storage-only CC recipients produce String.Empty here.
    ''' </summary>
    Private Function CCHosts1() As String
        Dim CCHost As String = Nothing
        Dim result As String = String.Empty
        Try
            result = String.Empty
            For i As Integer = 0 To msg.CC.Count - 1
                If Not String.IsNullOrEmpty(msg.CC(i).Host) Then
                    result += (msg.CC(i).Host + StringTable.LookupText651())
                End If
            Next
            CCHost = result
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
        Return CCHost
    End Function
    Private Function CCUsers1() As String
        Dim CCUser As String = Nothing
        Dim result As String = String.Empty
        Try
            result = String.Empty
            For i As Integer = 0 To msg.CC.Count - 1
                If Not String.IsNullOrEmpty(msg.CC(i).User) Then
                    result += (msg.CC(i).User + StringTable.LookupText651())
                End If
            Next
            CCUser = result
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
        Return CCUser
    End Function
    ''' <summary>
    ''' Runs the two header passes in order: ReadMessageHeaders must fill msg.Headers before
    ''' getheader can copy addresses and the subject out of it; a failure in either is logged and
    ''' stops both.
    ''' </summary>
    Private Sub ReadHeaders(ByVal reader As IO.StringReader)
        Try
            ReadMessageHeaders(reader)
            getheader(reader)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText636(), StringTable.LookupText679(), ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Inspects the shared header field, so it reflects whatever line ReadHeader stored last; it
    ''' returns True when that line contains the LookupText620 marker.
    ''' </summary>
    Public Function Isvalidheadervalue() As Boolean
        Try
            If Not header.Contains(StringTable.LookupText620()) Then
                Return False
            End If
            Return True
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Copies header values into the typed MailMessage members, each in its own Try so a bad CC
    ''' list does not prevent To, From, ReplyTo or Subject from being filled; existing values are
    ''' never overwritten.
    ''' </summary>
    Private Sub getheader(ByVal reader As IO.StringReader)
        Try
            Dim address As String = String.Empty
            Dim tem() As String
            ' The header value is split on commas and each piece is added only if IsvalidEmail
            ' accepts it; pieces that fail are silently dropped.
            If (msg.[CC].Count = 0) AndAlso Not String.IsNullOrEmpty(msg.Headers(StringTable.LookupText670())) Then
                tem = msg.Headers(StringTable.LookupText670()).Split(New Char() {","c})
                For i As Integer = 0 To tem.Length - 1
                    If IsvalidEmail(tem(i)) Then
                        Dim objMail As New MailAddress(tem(i))
                        msg.CC.Add(objMail)
                    End If
                Next
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText636(), StringTable.LookupText671(), StringTable.LookupText672(), ex.Message)
        End Try

        Try
            ' Same split-and-validate rule as for CC; msg.To is filled only when it is still
            ' empty.
            If (msg.[To].Count = 0) AndAlso Not String.IsNullOrEmpty(msg.Headers(StringTable.LookupText673())) Then
                Dim tem() As String
                tem = msg.Headers(StringTable.LookupText673()).Split(New Char() {","c})
                For i As Integer = 0 To tem.Length - 1
                    If IsvalidEmail(tem(i)) Then
                        Dim objMail As New MailAddress(tem(i))
                        msg.[To].Add(objMail)
                    End If
                Next
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText636(), StringTable.LookupText671(), StringTable.LookupText674(), ex.Message)
        End Try

        Try
            ' From is taken from the header only when msg.From is still Nothing, and later
            ' EnsureFromAddress then leaves it untouched.
            If (msg.From Is Nothing) AndAlso Not String.IsNullOrEmpty(msg.Headers(StringTable.LookupText675())) Then
                If IsvalidEmail(msg.Headers(StringTable.LookupText675())) Then
                    msg.From = (New MailAddress(msg.Headers(StringTable.LookupText675()).ToString()))
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText636(), StringTable.LookupText671(), StringTable.LookupText254(), ex.Message)
        End Try

        Try
            If (msg.ReplyTo Is Nothing) AndAlso Not String.IsNullOrEmpty(msg.Headers(StringTable.LookupText676())) Then
                If IsvalidEmail(msg.Headers(StringTable.LookupText676())) Then
                    msg.ReplyTo = (New MailAddress(msg.Headers(StringTable.LookupText676()).ToString()))
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText636(), StringTable.LookupText671(), StringTable.LookupText677(), ex.Message)
        End Try

        Try
            ' Getheadervalue is used here instead of the indexer so the lookup ignores case; a
            ' missing header yields String.Empty.
            If [String].IsNullOrEmpty(msg.Subject) Then
                msg.Subject = Getheadervalue(msg.Headers, StringTable.LookupText678())
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText636(), StringTable.LookupText671(), StringTable.LookupText599(), ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Returns True as soon as a line contains the LookupText620 marker, which ends the skipping
    ''' loop in ReadMessageHeaders even when the value is blank.
    ''' </summary>
    Private Function ParseHeaderLine(ByRef headerLine As String) As Boolean
        If headerLine.Contains(StringTable.LookupText620()) Then
            ' The name is everything before the first colon, lowercased, and the value is
            ' everything after it with leading spaces removed; "Subject:  Hi" gives name "subject"
            ' and value "Hi".
            Dim name As String = headerLine.Substring(0, headerLine.IndexOf(":"c)).ToLower()
            Dim RawHeaderValue As String = headerLine.Substring(headerLine.IndexOf(":"c) + 1)
            ' Blank values are not stored and do not become HeaderName, so a following
            ' continuation line attaches to the previous named header instead.
            If RawHeaderValue.TrimStart(" "c).Length > 0 Then
                msg.Headers(name) = headerLine.Substring(headerLine.IndexOf(":"c) + 1).TrimStart(" "c)
                ' The header field is set to this line, as ReadHeader does for the lines that
                ' follow.
                ReadHeader(headerLine)
                HeaderName = name
            End If
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Runs in two phases: it discards lines until ParseHeaderLine accepts one, then reads further
    ''' lines until an empty line or the end of the text, which marks the end of the header block.
    ''' </summary>
    Private Sub ReadMessageHeaders(ByVal reader As IO.StringReader)
        Try
            Dim Mail As MailMessage = New MailMessage
            Dim cont As ContentType = New ContentType
            Dim contentclss As String = String.Empty
            ' If the text ends before any accepted line, ReadLine returns Nothing and the Contains
            ' call in ParseHeaderLine throws; the exception is logged below with the file name and
            ' parsing stops.
            While Not ParseHeaderLine(reader.ReadLine())

            End While

            ' ReadHeader stores each line in the header field before the tests below examine it;
            ' IsNullOrEmpty treats both a blank line and the end of the text as the end of
            ' headers.
            While Not String.IsNullOrEmpty((ReadHeader(reader.ReadLine())))
                ' Lines matching the LookupText667 pattern are treated as continuations: the
                ' leading tabs and spaces are removed and the text is appended to the last named
                ' header with LookupText668 between them.
                If System.Text.RegularExpressions.Regex.IsMatch(header, StringTable.LookupText667()) Then
                    msg.Headers(HeaderName) = Getheadervalue(msg.Headers, HeaderName) + StringTable.LookupText668() + header.TrimStart(ControlChars.Tab, " "c)
                ElseIf Isvalidheadervalue() Then
                    Dim str As String = header.Substring(0, header.IndexOf(":"c)).ToLower()
                    Dim RawHeaderValue As String = header.Substring(header.IndexOf(":"c) + 1)
                    ' Assigning through the NameValueCollection indexer replaces any earlier
                    ' value, so for a header that appears twice only the later value is kept.
                    If RawHeaderValue.TrimStart(" "c).Length > 0 Then msg.Headers(str) = header.Substring(header.IndexOf(":"c) + 1).TrimStart(" "c)
                    HeaderName = str
                Else
                    ' The first line that is neither a continuation nor contains the marker ends
                    ' header parsing, even if more header lines follow.
                    Return
                End If
            End While
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText636(), StringTable.LookupText669(), ReceivedFilename, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Compares each key with String.Equals, which is ordinal and case-sensitive, unlike
    ''' Getheadervalue; keys written by ReadMessageHeaders are lowercased.
    ''' </summary>
    Public Function ContentTypeExists(ByVal headerKeys As Specialized.NameObjectCollectionBase.KeysCollection) As Boolean
        Try
            For Each key As String In headerKeys
                If [String].Equals(key, StringTable.LookupText666()) Then
                    Return True
                End If
            Next

            Return False
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' When a boundary is given, lines are skipped until one containing it is found, and header
    ''' parsing starts on the line after it; the whole sequence shares the reader's position.
    ''' </summary>
    Private Sub ReadMultiPartHeader(ByVal boundaryID As String, ByVal reader As IO.StringReader)
        Try
            If Not String.IsNullOrEmpty(boundaryID) Then
                ' If the reader runs out before the boundary appears, ReadHeader returns Nothing,
                ' TrimEnd throws, and the exception is rethrown to the caller.
                While Not ReadHeader(reader.ReadLine()).TrimEnd().Contains(boundaryID)
                End While
            End If
            ReadMessageHeaders(reader)
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Scans keys linearly with an invariant-culture, case-insensitive comparison and returns the
    ''' first match; when no key matches it returns String.Empty rather than Nothing.
    ''' </summary>
    Private Function Getheadervalue(ByVal headers As Specialized.NameValueCollection, ByVal headername As String) As String
        Try
            For Each var As String In headers.Keys
                If (var.Equals(headername, StringComparison.InvariantCultureIgnoreCase)) Then
                    Return headers(var)
                End If
            Next

            Return String.Empty
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Accepts an address only if it matches the LookupText665 pattern and
    ''' System.Net.Mail.MailAddress can also parse it; either check failing gives False.
    ''' </summary>
    Private Function IsvalidEmail(ByVal AddressString As String) As Boolean
        Try
            If CheckValidEmail(AddressString) Then
                Try
                    Dim obj As MailAddress = New MailAddress(AddressString)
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
    ''' Besides returning the line, it records it in the shared header field, which is what
    ''' Isvalidheadervalue and the continuation test read.
    ''' </summary>
    Private Function ReadHeader(ByVal headerLine As String) As String
        Try
            header = headerLine
            Return header
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' A new Regex is built on each call; Match.Success is True whenever the pattern matches
    ''' somewhere in the address.
    ''' </summary>
    Private Function CheckValidEmail(ByVal address As String) As Boolean
        Try
            Dim expression As New System.Text.RegularExpressions.Regex(StringTable.LookupText665())
            Dim Match As System.Text.RegularExpressions.Match = expression.Match(address)
            Return Match.Success
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Dispatches each root element by name to one reader branch, and Continue For makes the first
    ''' matching test win, so the order of the tests decides which field a name that matches several
    ''' rules feeds.
    ''' </summary>
    Private Sub StructuredStorageRetriver(ByVal rootStorage As Storage, ByVal information As StatStg, ByVal storageelements As Storage.StorageElementsCollection)
        Dim substorage As Storage = Nothing
        Dim subStream As Stream = Nothing
        Try
            ' Start and end of the walk are logged with the file name; the end entry is written in
            ' Finally so it appears even after a failure.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText636(), StringTable.LookupText641(), StringTable.LookupText642(), ReceivedFilename)
            ' The For Each reuses the information parameter as its loop variable and evaluates
            ' storageelements once, so reassigning storageelements inside the attachment and
            ' recipient branches does not change which root elements are visited.
            For Each information In storageelements

                Try
                    ' Element names ending in LookupText643 are read as ASCII and all others as
                    ' Encoding.Unicode, which is UTF-16 little endian.
                    Dim readEncoding As Encoding = CType(IIf(information.Name.EndsWith(StringTable.LookupText643()), Encoding.ASCII, Encoding.Unicode), Encoding)

                    'Retrive from and Valid Email Address
                    If information.Name.StartsWith(StringTable.LookupText644()) Then
                        ' The whole header stream is read into memory and wrapped in a
                        ' StringReader so ReadHeaders can consume it line by line.
                        Using stream As Stream = rootStorage.OpenStream(information.Name)
                            Using reader As New IO.StreamReader(stream, readEncoding)
                                Me.ReadHeaders(New IO.StringReader(reader.ReadToEnd()))
                                reader.Close()
                            End Using
                            stream.Close()
                        End Using
                        Continue For
                    End If
                    'GetFromAddress
                    If information.Name.StartsWith(StringTable.LookupText645()) Then
                        Using stream As Stream = rootStorage.OpenStream(information.Name)
                            Using reader As New IO.StreamReader(stream, readEncoding)
                                ' The sender address, sender name and display name streams are
                                ' trimmed of surrounding whitespace, which also removes trailing
                                ' null characters only if Trim treats them as whitespace.
                                FromAddress1 = reader.ReadToEnd().Trim()
                                reader.Close()
                            End Using
                            stream.Close()
                        End Using
                        Continue For
                    End If

                    'GetFromName
                    If information.Name.StartsWith(StringTable.LookupText646()) Then
                        Using stream As Stream = rootStorage.OpenStream(information.Name)
                            Using reader As New IO.StreamReader(stream, readEncoding)
                                SenderName = reader.ReadToEnd().Trim()
                                reader.Close()
                            End Using
                            stream.Close()
                        End Using
                        Continue For
                    End If

                    'Get From Display name
                    If information.Name.StartsWith(StringTable.LookupText647()) Then
                        Using stream As Stream = rootStorage.OpenStream(information.Name)
                            Using reader As New IO.StreamReader(stream, readEncoding)
                                FromName = reader.ReadToEnd().Trim()
                                reader.Close()
                            End Using
                            stream.Close()
                        End Using
                        Continue For
                    End If

                    'GetAttachmentNames
                    If information.Name.Contains(StringTable.LookupText648()) Then
                        ' Only one substorage is kept open at a time: the previous one is disposed
                        ' before the next is opened, and the Finally block disposes the last.
                        If substorage IsNot Nothing Then substorage.Dispose() : substorage = Nothing
                        substorage = rootStorage.OpenStorage(information.Name)
                        ' From here storageelements names the attachment substorage's entries,
                        ' which are checked for the two possible name entries.
                        storageelements = substorage.Elements()
                        Dim attachEntry As String = String.Empty

                        ' The first entry found decides the encoding: LookupText649 is read as
                        ' ASCII, otherwise LookupText650 as Unicode.
                        If storageelements.Values.Contains(StringTable.LookupText649()) Then
                            attachEntry = StringTable.LookupText649()
                            readEncoding = Encoding.ASCII

                        ElseIf storageelements.Values.Contains(StringTable.LookupText650()) Then
                            attachEntry = StringTable.LookupText650()
                            readEncoding = Encoding.Unicode
                        End If
                        ' An attachment substorage with neither entry is skipped without changing
                        ' Attachcount or AttachmentNameList.
                        If String.IsNullOrEmpty(attachEntry) Then
                            Continue For
                        End If
                        Using attachmentStream As Stream = substorage.OpenStream(attachEntry)
                            Using reader As New IO.StreamReader(attachmentStream, readEncoding)
                                AttachmentNameList += (reader.ReadToEnd().TrimEnd(ControlChars.NullChar) + StringTable.LookupText651())
                                Attachcount += 1
                                reader.Close()
                            End Using
                            attachmentStream.Close()
                        End Using
                        Continue For
                    End If

                    'Get Array Value
                    If information.Name.Contains(StringTable.LookupText652()) Then
                        ' Each recipient substorage is read in its own inner loop; a failure on
                        ' one entry is logged and the loop moves on to the next entry.
                        If substorage IsNot Nothing Then substorage.Dispose() : substorage = Nothing
                        substorage = rootStorage.OpenStorage(information.Name)
                        storageelements = substorage.Elements()
                        ' dll and cv are reset for each recipient substorage and hold the latest
                        ' name and address read in it, which Getrecipienttype receives when the
                        ' property stream is reached.
                        Dim dll As String = String.Empty
                        Dim cv As String = String.Empty
                        For Each info As StatStg In storageelements
                            Try
                                ' The three prefixes are read in enumeration order, so the
                                ' recipient type can only be matched with an address if the
                                ' address stream is enumerated before the property stream;
                                ' otherwise cv is still empty.
                                If info.Name.StartsWith(StringTable.LookupText653()) Then
                                    readEncoding = CType(IIf(info.Name.EndsWith(StringTable.LookupText643()), Encoding.ASCII, Encoding.Unicode), Encoding)
                                    Using recipientStream As Stream = substorage.OpenStream(info.Name)
                                        Using reader As New IO.StreamReader(recipientStream, readEncoding)
                                            dll = reader.ReadToEnd()
                                            ' Recipient names and addresses are appended without
                                            ' trimming trailing null characters, unlike the
                                            ' attachment and display-name values.
                                            RecipientNamesText = RecipientNamesText & dll & StringTable.LookupText651()
                                            reader.Close()
                                        End Using
                                        recipientStream.Close()
                                    End Using
                                ElseIf info.Name.StartsWith(StringTable.LookupText654()) Then
                                    readEncoding = CType(IIf(info.Name.EndsWith(StringTable.LookupText643()), Encoding.ASCII, Encoding.Unicode), Encoding)
                                    Using recipientStream As Stream = substorage.OpenStream(info.Name)
                                        Using reader As New IO.StreamReader(recipientStream, readEncoding)
                                            cv = reader.ReadToEnd()

                                            Recipient += (cv + StringTable.LookupText651())
                                            reader.Close()
                                        End Using
                                        recipientStream.Close()
                                    End Using
                                ElseIf info.Name.StartsWith(StringTable.LookupText655()) Then
                                    Using recipientStream As Stream = substorage.OpenStream(info.Name)
                                        ' Buffer size comes from the element size in the storage
                                        ' listing; a size of zero gives an empty array and
                                        ' Getrecipienttype then finds no entries.
                                        Dim buffer As Byte() = New Byte(info.Size - 1) {}
                                        recipientStream.Read(buffer, 0, buffer.Length)
                                        recipientStream.Close()
                                        'Get the Recepient type from its data
                                        Getrecipienttype(buffer, dll, cv)
                                    End Using
                                End If

                            Catch ex As Exception
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText636(), StringTable.LookupText641(), ex.Message)
                            End Try
                        Next
                        Continue For
                    End If

                    'Append to the sender name
                    If information.Name.Contains(StringTable.LookupText656()) Then
                        Using stream As Stream = rootStorage.OpenStream(information.Name)
                            Using reader As New IO.StreamReader(stream, readEncoding)
                                ' Appends with LookupText657 after each value, so a later
                                ' assignment from the LookupText646 stream would replace anything
                                ' accumulated here.
                                SenderName &= reader.ReadToEnd() + StringTable.LookupText657()
                                reader.Close()
                            End Using
                            stream.Close()
                        End Using
                        Continue For
                    End If

                    'GetTODisplayName()
                    If information.Name.StartsWith(StringTable.LookupText658()) Then
                        Using stream As Stream = rootStorage.OpenStream(information.Name)
                            Using reader As New IO.StreamReader(stream, readEncoding)
                                ' Uses &= so a second matching stream adds to the earlier names
                                ' instead of replacing them, and the count below is recomputed
                                ' over the combined text.
                                SendToNames &= reader.ReadToEnd().TrimEnd(ControlChars.NullChar)
                                If Not String.IsNullOrEmpty(SendToNames) Then
                                    SendToNames &= StringTable.LookupText657()
                                    Dim sendToParts As String() = Split(SendToNames, StringTable.LookupText657())
                                    ' One separator is appended before splitting, so two names
                                    ' joined by LookupText657 become three parts with an empty
                                    ' last part, giving a count of 2.
                                    noofsendto = (sendToParts.Length - 1)
                                Else
                                    ' An empty stream stores Nothing, which SendToDisplayNames
                                    ' passes on to callers.
                                    SendToNames = Nothing
                                End If
                                reader.Close()
                            End Using
                            stream.Close()
                        End Using
                        Continue For
                    End If

                    'GetCCDisplayName()
                    If information.Name.StartsWith(StringTable.LookupText659()) Then
                        Using stream As Stream = rootStorage.OpenStream(information.Name)
                            Using reader As New IO.StreamReader(stream, readEncoding)
                                ' Unlike SendToNames, CCNames is assigned rather than appended, so
                                ' only the last CC display-name stream counts.
                                CCNames = reader.ReadToEnd().TrimEnd(ControlChars.NullChar)

                                If Not String.IsNullOrEmpty(CCNames) Then
                                    CCNames &= StringTable.LookupText657()
                                    Dim ccParts As String() = Split(CCNames, StringTable.LookupText657())
                                    noofcc = (ccParts.Length - 1)
                                Else
                                    CCNames = Nothing
                                End If


                                reader.Close()
                            End Using
                            stream.Close()
                        End Using
                        Continue For
                    End If

                    'getsubject
                    If information.Name.StartsWith(StringTable.LookupText660()) Then
                        Using stream As Stream = rootStorage.OpenStream(information.Name)
                            Using reader As New IO.StreamReader(stream, readEncoding)
                                ' Subject, title and body streams drop trailing null characters
                                ' only; leading or embedded nulls are kept.
                                SubjectText = reader.ReadToEnd().TrimEnd(ControlChars.NullChar)
                                reader.Close()
                            End Using
                            stream.Close()
                        End Using
                        Continue For
                    End If

                    'gettitle
                    If information.Name.StartsWith(StringTable.LookupText661()) Then
                        Using stream As Stream = rootStorage.OpenStream(information.Name)
                            Using reader As New IO.StreamReader(stream, readEncoding)
                                TitleText = reader.ReadToEnd().TrimEnd(ControlChars.NullChar)
                                reader.Close()
                            End Using
                            stream.Close()
                        End Using
                        Continue For
                    End If

                    'getbody
                    If information.Name.StartsWith(StringTable.LookupText662()) Then
                        Using stream As Stream = rootStorage.OpenStream(information.Name)
                            Using reader As New IO.StreamReader(stream, readEncoding)
                                BodyText = reader.ReadToEnd().TrimEnd(ControlChars.NullChar)
                                reader.Close()
                            End Using
                            stream.Close()
                        End Using
                        Continue For
                    End If
                    'GetEmailBody
                    If information.Name.StartsWith(StringTable.LookupText663()) Then
                        Using stream As Stream = rootStorage.OpenStream(information.Name)
                            Using reader As New IO.StreamReader(stream, readEncoding)
                                ' Writes the same BodyText field as the previous branch, so the
                                ' last of the two streams enumerated supplies the body.
                                BodyText = reader.ReadToEnd().TrimEnd(ControlChars.NullChar)
                                reader.Close()
                            End Using
                            stream.Close()
                        End Using
                        Continue For
                    End If
                    'Get the message times
                    If information.Name.StartsWith(StringTable.LookupText655()) Then
                        Using stream As Stream = rootStorage.OpenStream(information.Name)
                            ' Root-level property entries start at offset 32, whereas recipient
                            ' property streams are scanned from offset 8 in Getrecipienttype.
                            Dim buffer As Byte() = New Byte(information.Size - 1) {}
                            stream.Read(buffer, 0, buffer.Length)
                            stream.Close()
                            Getpropvalue(buffer, 32)
                        End Using
                        Continue For

                    End If

                Catch ex As Exception
                    ' A failure on one element is logged with its name and type and the walk
                    ' continues with the next element.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText636(), StringTable.LookupText641(), information.Name, information.Type, ex.Message)
                End Try
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText636(), StringTable.LookupText641(), ex.Message)
        Finally

            If substorage IsNot Nothing Then
                substorage.Dispose()
            End If
            ' Logged after the substorage is disposed, whether the walk completed or failed.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText636(), StringTable.LookupText641(), StringTable.LookupText664(), ReceivedFilename)
        End Try
    End Sub
    ''' <summary>
    ''' Scans a recipient property stream in 16-byte entries starting at offset 8, looking for the
    ''' entry whose identifier matches LookupText639 and whose type is PT_LONG, then sorts the
    ''' address into Sendtoarray or CCarray.
    ''' </summary>
    Private Sub Getrecipienttype(ByVal bytarray As Byte(), ByVal ddl As String, ByVal CVT As String)
        Try
            ' Entries are visited at offsets 8, 24, 40 and so on; an entry cut short at the end of
            ' the buffer throws in a conversion and is caught and logged by the per-entry Try.
            For i As Integer = 8 To bytarray.Length - 1 Step 16
                Dim propertyTag As UShort
                Dim recipientType As Integer

                Try
                    ' The first two bytes of an entry are read as a little-endian type code, which
                    ' is compared with PT_LONG below.
                    propertyTag = BitConverter.ToUInt16(bytarray, i)
                    Dim dataBytes As Byte() = New Byte(1) {}
                    ' The identifier bytes are swapped before formatting, so bytes 0x34, 0x12 at
                    ' i+2 and i+3 give BitConverter.ToString output "12-34" before the
                    ' LookupText631 text is removed for the comparison.
                    dataBytes(0) = bytarray(i + 3)
                    dataBytes(1) = bytarray(i + 2)
                    Dim propString As String = BitConverter.ToString(dataBytes).Replace(StringTable.LookupText631(), "")

                    Select Case propString
                        Case StringTable.LookupText639()
                            Try

                                If propertyTag = PT_LONG Then
                                    ' The 32-bit value is read from offset i+8, the data part of
                                    ' the entry; 1 adds the address to Sendtoarray, 2 to CCarray,
                                    ' and any other value is only logged.
                                    recipientType = BitConverter.ToInt32(bytarray, i + 8)
                                    Select Case recipientType
                                        Case 1
                                            Sendtoarray.Add(CVT)
                                        Case 2
                                            CCarray.Add(CVT)
                                        Case Else
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText636(), StringTable.LookupText637(), StringTable.LookupText638(), propString, StringTable.LookupText640(), CVT)
                                    End Select
                                End If
                            Catch ex As Exception
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText636(), StringTable.LookupText637(), StringTable.LookupText638(), propString, ex.Message)
                            End Try
                    End Select
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText636(), StringTable.LookupText637(), StringTable.LookupText638(), ex.Message)
                End Try
            Next

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText636(), StringTable.LookupText637(), ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Scans the root property stream in 16-byte entries from the given offset and stores up to
    ''' four PT_SYSTIME values into the time fields; it returns String.Empty in every case, so
    ''' callers use the fields, not the result.
    ''' </summary>
    Private Function Getpropvalue(ByVal bt As Byte(), ByVal start As Integer) As Object
        Try


            ' With start 32 the entries are read at 32, 48, 64 and so on; a trailing partial entry
            ' fails in BitConverter and is logged without stopping the scan.
            For i As Integer = start To bt.Length - 1 Step 16
                Dim propertyTag As UShort
                Try

                    propertyTag = BitConverter.ToUInt16(bt, i)
                    Dim dataBytes As Byte() = New Byte(1) {}
                    dataBytes(0) = bt(i + 3)
                    dataBytes(1) = bt(i + 2)
                    Dim propString As String = BitConverter.ToString(dataBytes).Replace(StringTable.LookupText631(), "")
                    ' The type must be PT_SYSTIME before the identifier is compared, so an entry
                    ' with a matching identifier but another type is ignored.
                    Select Case propertyTag
                        Case PT_SYSTIME

                            Select Case propString
                                Case StringTable.LookupText632()
                                    ' The 64-bit value at i+8 is treated as a FILETIME and
                                    ' converted to local time by DateTime.FromFileTime; a value
                                    ' out of range throws and is logged per entry.
                                    SubmitTime = CStr(DateTime.FromFileTime(BitConverter.ToInt64(bt, i + 8)))
                                Case StringTable.LookupText633()
                                    DeliveryTime = CStr(DateTime.FromFileTime(BitConverter.ToInt64(bt, i + 8)))

                                Case StringTable.LookupText634()

                                    CreationTime = CStr(DateTime.FromFileTime(BitConverter.ToInt64(bt, i + 8)))
                                Case StringTable.LookupText635()
                                    LastModificationTime = CStr(DateTime.FromFileTime(BitConverter.ToInt64(bt, i + 8)))
                            End Select
                    End Select
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText636(), StringTable.LookupText637(), StringTable.LookupText638(), ex.Message)
                End Try
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText636(), StringTable.LookupText637(), ex.Message)
        End Try
        Return String.Empty
    End Function

    ''' <summary>
    ''' Retrieves the exact UTC time from the bytearray.
    ''' </summary>
    ''' <param name="dateBytes">The bytearray which holds the Timebytes.</param>
    ''' <returns>The converted date</returns>
    Public Shared Function GetUtcTimeFromBytes(ByVal dateBytes As Byte()) As DateTime
        ' Combines the first eight bytes as a little-endian FILETIME and converts it to UTC,
        ' unlike Getpropvalue, which converts to local time; fewer than eight bytes make
        ' BitConverter throw to the caller.
        Dim dt As DateTime = DateTime.MinValue
        Dim fId As New System.Runtime.InteropServices.ComTypes.FILETIME()
        Dim i As Integer = BitConverter.ToInt32(dateBytes, 0)
        Dim highPart As Integer = BitConverter.ToInt32(dateBytes, 4)
        fId.dwLowDateTime = i
        fId.dwHighDateTime = highPart
        ' The low part is masked with &HFFFFFFFFL so a negative Int32 does not sign-extend: a low
        ' part of -1 becomes 0x00000000FFFFFFFF instead of all ones, which would otherwise wipe
        ' out the high part in the Or.
        dt = DateTime.FromFileTimeUtc((CLng(fId.dwHighDateTime) << 32) Or (fId.dwLowDateTime And &HFFFFFFFFL))
        Return dt
    End Function
    ''' <summary>
    ''' Converts the text with CBool, so "true" or "false" in any case and numeric strings such as
    ''' "0" or "1" are accepted; Nothing or any other text throws and the Catch returns False.
    ''' </summary>
    Private Function ParseEncoded(ByVal WhichLang As String) As Boolean
        Try
            If CBool(WhichLang.ToLower()) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class
End Namespace
