' Reads an Internet shortcut file into a dictionary of lowercased keys and their values, and
' exposes selected entries as read-only properties. The constructor loads the file as ASCII text
' and passes it to Parse. Parse skips ahead to the section marker line and then collects key=value
' lines until it reaches a blank line or the end of the text. Property getters only read the
' dictionary and return Nothing for keys that were not found.
Namespace App.Documents
    Friend Class UrlShortcut

#Region " Member Variables "

        Private currentLine As String = String.Empty
        Private values As IDictionary(Of String, String) = New Dictionary(Of String, String)

        Private Const SectionHeader As String = "[InternetShortcut]"
        Private Const KeySeparator As String = "="


#End Region

#Region " Constructor "

        ''' <summary>
        ''' Any failure, including a file without the section marker, is rethrown as a plain
        ''' Exception with a string-table message and no inner exception.
        ''' </summary>
        Public Sub New(ByVal Filename As String)

            Try

                Dim aby() As Byte

                Using objFileStream As New System.IO.FileStream(Filename, IO.FileMode.Open, IO.FileAccess.Read)

                    ' Using Length as the upper bound allocates one byte more than the file holds;
                    ' that final zero byte decodes to a NUL character, which Parse trims from the
                    ' last line.
                    ReDim aby(CInt(objFileStream.Length))
                    objFileStream.Read(aby, 0, CInt(objFileStream.Length))

                End Using

                Parse(New IO.StringReader(New String(System.Text.Encoding.ASCII.GetChars(aby))))

            Catch ex As Exception
                Throw New Exception(StringTable.LookupText707())
            End Try

        End Sub

#End Region

#Region " Properties "

        ''' <summary>
        ''' Returns Nothing, not an empty string, when the key is absent.
        ''' </summary>
        Public ReadOnly Property Url() As String
            Get
                If values.ContainsKey(StringTable.LookupText706()) = True Then
                    Return values(StringTable.LookupText706())
                Else
                    Return Nothing
                End If
            End Get
        End Property

        Public ReadOnly Property IconFile() As String
            Get
                If values.ContainsKey(StringTable.LookupText705()) = True Then
                    Return values(StringTable.LookupText705())
                Else
                    Return Nothing
                End If
            End Get
        End Property

        Public ReadOnly Property IconIndex() As String
            Get
                If values.ContainsKey(StringTable.LookupText704()) = True Then
                    Return values(StringTable.LookupText704())
                Else
                    Return Nothing
                End If
            End Get
        End Property

        Public ReadOnly Property HotKey() As String
            Get
                If values.ContainsKey(StringTable.LookupText703()) = True Then
                    Return values(StringTable.LookupText703())
                Else
                    Return Nothing
                End If
            End Get
        End Property

        Public ReadOnly Property FeedUrl() As String
            Get
                If values.ContainsKey(StringTable.LookupText702()) = True Then
                    Return values(StringTable.LookupText702())
                Else
                    Return Nothing
                End If
            End Get
        End Property

        Public ReadOnly Property PreviewSize() As String
            Get
                If values.ContainsKey(StringTable.LookupText701()) = True Then
                    Return values(StringTable.LookupText701())
                Else
                    Return Nothing
                End If
            End Get
        End Property

        Public ReadOnly Property IsLivePreview() As String
            Get
                If values.ContainsKey(StringTable.LookupText700()) = True Then
                    Return values(StringTable.LookupText700())
                Else
                    Return Nothing
                End If
            End Get
        End Property

#End Region

#Region " Internal Methods "

        Private Function SetCurrentLine(ByVal line As String) As String
            Try

                currentLine = line
                Return currentLine

            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        Private Sub Parse(ByVal reader As IO.StringReader)
            Try

                ' Skips lines up to and including the first one containing the marker; if the text
                ' ends first, ReadLine yields Nothing and Contains throws, which the constructor
                ' turns into its own error.
                Do While SetCurrentLine(reader.ReadLine()).Contains(StringTable.LookupText698()) = False
                Loop

                ' End of text becomes an empty string, so the loop stops either there or at the
                ' first blank line inside the section; trailing NUL characters are trimmed before
                ' the check.
                Do While Not String.IsNullOrEmpty(SetCurrentLine(If(reader.ReadLine(), String.Empty).TrimEnd(New Char)))
                    If currentLine.Contains(StringTable.LookupText699()) Then

                        ' The key is the text before the first equals sign, lowercased, so
                        ' "IconIndex=0" stores key "iconindex" with value "0".
                        Dim strKey As String = currentLine.Substring(0, currentLine.IndexOf("="c)).ToLower()

                        ' A line that starts with the equals sign gives an empty key and is
                        ' ignored.
                        If Not String.IsNullOrEmpty(strKey) Then
                            Dim strValue As String = currentLine.Substring(currentLine.IndexOf("="c) + 1)
                            If strValue.TrimStart(" "c).Length() > 0 Then
                                ' Only leading spaces are removed from the value; Add throws on a
                                ' repeated key, which makes the whole constructor fail.
                                values.Add(strKey.ToLower(), currentLine.Substring(currentLine.IndexOf("="c) + 1).TrimStart(" "c))
                            End If
                        End If
                    End If
                Loop

            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Sub

#End Region

    End Class
End Namespace
