' Reads an e-mail file's header block into a name/value table and exposes a few common headers as
' read-only string properties. The constructor loads the whole file as ASCII text and passes it
' through Parse to ReadHeaders. ReadHeaders fills the shared headers collection line by line,
' using the currentLine field as the cursor that Isvalidheadervalue inspects. Every property
' getter then looks up its header through GetHeaderValue, so lookups only make sense after
' construction and return an empty string for absent headers.
Imports System.Collections.Specialized
Imports System.Net.Mail
Imports System.Text.RegularExpressions

Namespace App.Documents
    Friend Class EmailHeaderReader

#Region "Constructor"

        ''' <summary>
        ''' Any failure while opening, reading or parsing surfaces as a plain Exception whose
        ''' message comes from the string table, and the original exception is not attached as an
        ''' inner exception.
        ''' </summary>
        Public Sub New(ByVal Filename As String)
            Try

                Dim aby() As Byte

                Using objFileStream As New System.IO.FileStream(Filename, IO.FileMode.Open, IO.FileAccess.Read)

                    ' Using Length - 1 as the upper bound gives exactly one slot per byte of the
                    ' file.
                    ReDim aby(CInt(objFileStream.Length) - 1)
                    objFileStream.Read(aby, 0, CInt(objFileStream.Length))

                End Using

                ' ASCII decoding turns any byte above 127 into a question mark, so non-ASCII
                ' header text does not survive intact.
                Parse(New IO.StringReader(New String(System.Text.Encoding.ASCII.GetChars(aby))))

            Catch ex As Exception
                Throw New Exception(StringTable.LookupText697())
            End Try

        End Sub

#End Region

#Region "Member Variables"

        ''' <summary>
        ''' Filled once by ReadHeaders, with lowercased header names as keys; a later line with the
        ''' same name replaces the earlier value.
        ''' </summary>
        Private headers As New Specialized.NameValueCollection
        ''' <summary>
        ''' Holds the line ReadHeaders is currently examining; Isvalidheadervalue reads it, so it
        ''' only has meaning during parsing.
        ''' </summary>
        Private currentLine As String = String.Empty
        Private headerText As String = String.Empty

#End Region

#Region "Properties"


        ''' <summary>
        ''' Like every property here, returns String.Empty rather than Nothing when the header was
        ''' not present.
        ''' </summary>
        Public ReadOnly Property From() As String
            Get
                Return GetHeaderValue(headers, StringTable.LookupText675())
            End Get
        End Property

        Public ReadOnly Property Subject() As String
            Get
                Return GetHeaderValue(headers, StringTable.LookupText678())
            End Get
        End Property

        Public ReadOnly Property MessageDate() As String
            Get
                Return GetHeaderValue(headers, StringTable.LookupText696())
            End Get
        End Property

        Public ReadOnly Property MIMEVersion() As String
            Get
                Return GetHeaderValue(headers, StringTable.LookupText695())
            End Get
        End Property

        Public ReadOnly Property ContentType() As String
            Get
                Return GetHeaderValue(headers, StringTable.LookupText694())
            End Get
        End Property

        Public ReadOnly Property XMimeOle() As String
            Get
                Return GetHeaderValue(headers, StringTable.LookupText685())
            End Get
        End Property

#End Region

#Region "Parsing"

        Private Sub Parse(ByVal reader As IO.StringReader)

            Try

                ReadHeaders(reader)

            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try

        End Sub

#End Region

#Region "Functions"

        ''' <summary>
        ''' Tests the current line rather than an argument, so its result depends on where
        ''' ReadHeaders has got to.
        ''' </summary>
        Public Function Isvalidheadervalue() As Boolean
            Try
                If currentLine.Contains(StringTable.LookupText620()) = False Then
                    Return False
                Else
                    Return True
                End If
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

#End Region

#Region "Methods"

        Private Sub ReadHeaders(ByVal reader As IO.StringReader)

            Try

                Dim objMailMessage As New MailMessage
                Dim objContentType As New System.Net.Mime.ContentType

                Dim strKey As String
                Dim strPreviousHeaderName As String = String.Empty

                ' Parsing stops at the end of the text or at the first empty line, which leaves
                ' the message body unread.
                While Not String.IsNullOrEmpty(SetCurrentLine(reader.ReadLine()))
                    ' A line matching this pattern is treated as a continuation: it is appended to
                    ' whatever header was seen last, after the table's separator and with its
                    ' leading tabs and spaces removed.
                    If Text.RegularExpressions.Regex.IsMatch(currentLine, StringTable.LookupText667()) = True Then
                        headers.Item(strPreviousHeaderName) = GetHeaderValue(headers, strPreviousHeaderName) & StringTable.LookupText668() & currentLine.TrimStart(vbTab, " ")
                    ElseIf Isvalidheadervalue() = True Then
                        ' The header name is everything before the first colon, lowercased, so
                        ' "Subject: Hello" yields key "subject" and value "Hello".
                        strKey = currentLine.Substring(0, currentLine.IndexOf(":"c)).ToLower

                        ' An empty value is not stored, but the name still becomes the previous
                        ' header, so a following continuation line creates the entry starting from
                        ' an empty value.
                        If currentLine.Substring(currentLine.IndexOf(":"c) + 1).TrimStart(" "c).Length() > 0 Then
                            headers(strKey) = currentLine.Substring(currentLine.IndexOf(":"c) + 1).TrimStart(" "c)
                        End If

                        strPreviousHeaderName = strKey
                    Else
                        ' The first line that is neither a continuation nor a header ends parsing
                        ' early, keeping whatever was read so far.
                        Return
                    End If
                End While

            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Sub


        ''' <summary>
        ''' Uses a case-sensitive ordinal match, so it only finds the name when the stored key has
        ''' exactly the same casing as the table entry.
        ''' </summary>
        Public Function ContentTypeExists(ByVal headerKeys As NameObjectCollectionBase.KeysCollection) As Boolean
            Try
                For Each strKey As String In headerKeys
                    If String.Equals(strKey, StringTable.LookupText666()) Then
                        Return True
                    End If
                Next
                Return False
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Does a linear scan with a case-insensitive comparison and returns the first matching
        ''' key's value, or String.Empty when nothing matches.
        ''' </summary>
        Private Function GetHeaderValue(ByVal collection As Specialized.NameValueCollection, ByVal name As String) As String
            Try
                For Each key As String In collection.Keys
                    If key.Equals(name, StringComparison.InvariantCultureIgnoreCase) Then
                        Return collection(key)
                    End If
                Next
                Return String.Empty
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' An address counts as valid only if it matches the pattern and MailAddress can also be
        ''' constructed from it; a construction failure is swallowed and reported as False.
        ''' </summary>
        Private Function IsValidEmailAddress(ByVal address As String) As Boolean
            Try

                If MatchesEmailPattern(address) Then
                    Try
                        Dim objEmailAdd As New MailAddress(address)
                        Return True
                    Catch ex As Exception
                    End Try
                    Return False
                End If
                Return False

            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        Private Function SetCurrentLine(ByVal line As String) As String
            Try
                currentLine = line
                Return currentLine
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function


        Private Function MatchesEmailPattern(ByVal address As String) As Boolean
            Try
                Dim objRegex As New System.Text.RegularExpressions.Regex(StringTable.LookupText665())
                Dim objMatch As Text.RegularExpressions.Match = objRegex.Match(address)
                Return objMatch.Success
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function
#End Region

    End Class
End Namespace
