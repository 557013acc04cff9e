' Reads metadata from zip-based packages without changing them. DocumentPropertyReader opens a
' file and looks up one entry by a name taken from StringTable. It extracts that entry into memory
' and scans its XML elements into string fields, which read-only properties expose. ZipPackageInfo
' checks that a path is a zip file, then walks its entries to build several delimited summary
' strings and a file count. Both classes do all their work in the constructor, so the properties
' hold final values once construction returns. Some errors are logged and swallowed, while others
' are rethrown as plain exceptions that carry only the message.
Imports System.IO
Imports System.Xml
Imports Pelvera.Windows.Application.Logging

Namespace App.Documents
    ''' <summary>
    ''' Every field starts as an empty string, so a value that is not found in the package reads
    ''' back as empty rather than Nothing.
    ''' </summary>
    Friend Class DocumentPropertyReader
        '
        ' Fields
        '
        Private m_Author As String = String.Empty
        Private m_Comment As String = String.Empty
        Private m_Subject As String = String.Empty
        Private m_Keywords As String = String.Empty
        Private m_Title As String = String.Empty
        Private m_Modified As String = String.Empty
        Private m_CreationDate As String = String.Empty
        Private m_RevisionNumber As String = String.Empty
        ''' <summary>
        ''' Holds the text as returned by FormatEditingTime, not the raw XML value, so it becomes
        ''' Nothing if that method fails.
        ''' </summary>
        Private m_TotalEditingTime As String = String.Empty

        '
        ' Constructors
        '
        Public Sub New(ByVal filename As String)
            Dim zipFile As FileSystem.ZipFile = Nothing
            ' The stream is opened before the Try, so a missing or unreadable file throws straight
            ' out of the constructor; once the stream is open, the Finally releases it on every
            ' path.
            Dim fileStream As New FileStream(filename, FileMode.Open, FileAccess.Read)
            Try
            'Open the package for reading.
            zipFile = FileSystem.ZipFile.ReadZipFile(fileStream)

            ' If ReadZipFile returns Nothing, no properties are read and every field keeps its
            ' empty string.
            If Not zipFile Is Nothing Then
                Dim appXmlFolder As String
                Dim appXmlName As String
                Dim zipEntry As FileSystem.ZipEntry = Nothing
                appXmlFolder = StringTable.LookupText618 'Common pathname to property pages
                appXmlName = StringTable.LookupText619 ' File name of property pages

                Try
                    ' Extraction happens only on an exact match in EntryFileNames; if there is no
                    ' match, the object is still built, with empty properties and no error.
                    If zipFile.EntryFileNames.Contains(appXmlFolder) Then
                        zipEntry = zipFile(appXmlFolder)
                        If Not zipEntry Is Nothing Then
                            ' Extract writes into the buffer and leaves its position at the end,
                            ' so it is rewound to 0; without that, the XML reader would see no
                            ' content.
                            Dim appStream As New MemoryStream
                            zipEntry.Extract(appStream)
                            appStream.Position = 0
                            ' ReadProperties logs XML errors instead of throwing, so a malformed
                            ' entry still yields an object with whatever fields were read before
                            ' the failure.
                            ReadProperties(appStream)
                            zipEntry = Nothing
                        End If
                    End If
                Catch ex As Exception
                    ' Any lookup or extraction failure reaches the caller as a plain Exception
                    ' with only the original message, without the original type or stack.
                    Throw New Exception(ex.Message)
                End Try
            End If
            Finally
                ' zipFile may still be Nothing here if ReadZipFile threw; both objects are
                ' released whether or not reading succeeded.
                If Not zipFile Is Nothing Then zipFile.Dispose()
                fileStream.Dispose()
            End Try
        End Sub

        '
        ' Methods
        '
        Public Sub ReadProperties(ByVal appStream As MemoryStream)
            Dim reader As XmlTextReader
            Try
                reader = New XmlTextReader(appStream)
                ' With no resolver, the reader does not fetch external resources such as DTDs that
                ' the document references.
                reader.XmlResolver = Nothing
                Do While reader.Read
                    ' reader.Name is the qualified name, so matching is exact and includes any
                    ' namespace prefix; if a name appears twice, the later value wins.
                    Select Case reader.Name
                        Case StringTable.LookupText623() 'Common name of the author
                            Me.m_Author = reader.ReadString()
                        Case StringTable.LookupText009() 'Comment
                            Me.m_Comment = reader.ReadString()
                        Case StringTable.LookupText624() 'Keywords
                            Me.m_Keywords = reader.ReadString
                        Case StringTable.LookupText005() 'Title
                            Me.m_Title = reader.ReadString
                        Case StringTable.LookupText006() 'Subject
                            Me.m_Subject = reader.ReadString
                        Case StringTable.LookupText625() 'Creation date
                            Me.m_CreationDate = reader.ReadString
                        Case StringTable.LookupText626() 'Modified time
                            Me.m_Modified = reader.ReadString
                        Case StringTable.LookupText627() 'TotalEditing Time
                            ' An empty element gives an empty string, which FormatEditingTime
                            ' returns unchanged.
                            Me.m_TotalEditingTime = Me.FormatEditingTime(reader.ReadString())
                        Case StringTable.LookupText628() 'Revision Number
                            Me.m_RevisionNumber = reader.ReadString
                    End Select
                Loop
            Catch ex As Exception
                ' The first XML error ends the scan; fields already set keep their values and no
                ' exception reaches the caller.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText621, StringTable.LookupText629, StringTable.LookupText630 & ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Replaces each upper-case "H" and "M" with one StringTable value R, then trims trailing
        ''' "S" characters. For example, "2H30M15S" becomes "2R30R15S" and then "2R30R15".
        ''' Lower-case letters are left as they are.
        ''' </summary>
        Private Function FormatEditingTime(ByVal Str As String) As String
            Try
                Dim strDelimeter() As Char = New Char() {"H"c, "M"c}
                Dim Index As Integer
                For Index = 0 To strDelimeter.Length - 1
                    Str = Str.Replace(CStr(strDelimeter(Index)), StringTable.LookupText620)
                Next
                ' TrimEnd removes every trailing "S", not just one, and leaves any "S" elsewhere
                ' untouched.
                Return Str.TrimEnd(New Char() {"S"c})
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText621, StringTable.LookupText616, StringTable.LookupText622 & ex.Message)
            End Try
            ' Reached only after the Catch has logged a failure, for example when Str is Nothing.
            Return Nothing
        End Function
        '
        ' Properties
        '
        Public ReadOnly Property Author() As String
            Get
                Return Me.m_Author
            End Get
        End Property

        Public ReadOnly Property Title() As String
            Get
                Return Me.m_Title
            End Get
        End Property

        Public ReadOnly Property Keywords() As String
            Get
                Return Me.m_Keywords
            End Get
        End Property

        Public ReadOnly Property Comment() As String
            Get
                Return Me.m_Comment
            End Get
        End Property

        Public ReadOnly Property Modified() As String
            Get
                Return Me.m_Modified
            End Get
        End Property

        Public ReadOnly Property CreationDate() As String
            Get
                Return Me.m_CreationDate
            End Get
        End Property

        Public ReadOnly Property RevisionNumber() As String
            Get
                Return Me.m_RevisionNumber
            End Get
        End Property

        Public ReadOnly Property TotalEditingTime() As String
            Get
                Return Me.m_TotalEditingTime
            End Get
        End Property
    End Class


    ''' <summary>
    ''' Builds summaries of a zip file's entries once, in the constructor, and exposes them as
    ''' concatenated strings.
    ''' </summary>
    Friend Class ZipPackageInfo
        '
        ' Fields
        '
        Private m_FileNames As String
        ''' <summary>
        ''' Counts only names that do not end with the StringTable.LookupText230 suffix, while the
        ''' per-entry summaries include every entry, so FileCount can be smaller than the number of
        ''' items in them.
        ''' </summary>
        Private m_FileCount As Integer
        Private m_LastModifiedDates As String
        Private m_CompressionRatio As String
        Private m_CompressedSize As String
        Private m_UnCompressedSize As String
        Private m_CompressionMethod As String


        '
        ' Constructors
        '
        Public Sub New(ByVal packagePath As String)
            ' Fields are reset before any check, so a non-zip path or a failure still leaves empty
            ' strings and a count of 0.
            Me.m_FileNames = String.Empty
            Me.m_FileCount = 0
            Me.m_LastModifiedDates = String.Empty
            Me.m_CompressionRatio = String.Empty
            Me.m_CompressedSize = String.Empty
            Me.m_UnCompressedSize = String.Empty
            Me.m_CompressionMethod = String.Empty

            Try
                Dim zipfile As FileSystem.ZipFile = Nothing
                ' A path that fails IsZipFile produces an empty summary and raises no error.
                If (FileSystem.ZipFile.IsZipFile(packagePath)) Then
                    Dim fileStream As New FileStream(packagePath, FileMode.Open, FileAccess.Read)
                    'Open the package for reading.
                    Try
                        zipfile = FileSystem.ZipFile.ReadZipFile(fileStream)
                        ' ReadEntries logs its own failures, so this Catch mostly sees errors from
                        ' ReadZipFile; those are logged rather than rethrown.
                        Me.ReadEntries(zipfile)
                        'Close the package.
                        zipfile.Dispose()
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText605, StringTable.LookupText616, StringTable.LookupText617 & ex.Message)
                    Finally
                        ' Runs whether or not reading succeeded, so the file handle is always
                        ' released once it has been opened.
                        fileStream.Dispose()
                    End Try
                End If
            Catch ex As Exception
                ' Covers failures from IsZipFile or from opening the FileStream, and passes on
                ' only their message.
                Throw New Exception(ex.Message)
            End Try


        End Sub

        '
        ' Methods
        '
        Private Sub ReadEntries(ByVal md As FileSystem.ZipFile)
            ' Each summary is built in its own Try block, so a failure in one leaves the others
            ' intact; the failing one keeps what it appended before the exception.
            Dim i As Integer
            Try
                For i = 0 To md.EntryFileNames.Count - 1
                    If Not md.EntryFileNames(i).EndsWith(StringTable.LookupText230) Then
                        Me.m_FileNames = (Me.m_FileNames & md.EntryFileNames(i) & StringTable.LookupText604)
                        Me.m_FileCount += 1
                    End If
                Next i
            Catch exception1 As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText605, StringTable.LookupText606, StringTable.LookupText607 & exception1.Message)
            End Try
            Try
                For i = 0 To (md.Count - 1)
                    ' Each item is the name, the LookupText608 separator, the value and the
                    ' LookupText604 terminator. For entries a and b this gives "a·d1;b·d2;", with
                    ' · standing for the separator and ; for the terminator.
                    Me.m_LastModifiedDates = (Me.m_LastModifiedDates & md(i).FileName & StringTable.LookupText608 & md(i).LastModified.ToString & StringTable.LookupText604)
                Next i
            Catch exception2 As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText605, StringTable.LookupText606, StringTable.LookupText609 & exception2.Message)
            End Try
            Try
                For i = 0 To (md.Count - 1)
                    ' With no decimal places, Decimal.Round uses round-half-to-even: 2.5 becomes 2
                    ' and 3.5 becomes 4.
                    Me.m_CompressionRatio = (Me.m_CompressionRatio & md(i).FileName & StringTable.LookupText608 & Decimal.Round(md(i).CompressionRatio) & StringTable.LookupText610)
                Next i
            Catch exception3 As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText605, StringTable.LookupText606, StringTable.LookupText611 & exception3.Message)
            End Try
            Try
                For i = 0 To (md.Count - 1)
                    ' Both size summaries end each item with LookupText612, while the dates and
                    ' methods use LookupText604.
                    Me.m_CompressedSize = (Me.m_CompressedSize & md(i).FileName & StringTable.LookupText608 & md(i).CompressedSize & StringTable.LookupText612)
                Next i
            Catch exception4 As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText605, StringTable.LookupText606, StringTable.LookupText613 & exception4.Message)
            End Try
            Try
                For i = 0 To (md.Count - 1)
                    Me.m_UnCompressedSize = (Me.m_UnCompressedSize & md(i).FileName & StringTable.LookupText608 & md(i).UncompressedSize & StringTable.LookupText612)
                Next i
            Catch exception5 As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText605, StringTable.LookupText606, StringTable.LookupText614 & exception5.Message)
            End Try
            Try
                For i = 0 To (md.Count - 1)
                    ' For codes other than 0 and 8 the name is Nothing, which concatenates as
                    ' nothing, so that item has only the entry name and the separator.
                    Me.m_CompressionMethod = (Me.m_CompressionMethod & md(i).FileName & StringTable.LookupText608 & Me.GetCompressionMethodName(md, i) & StringTable.LookupText604)
                Next i
            Catch exception6 As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText605, StringTable.LookupText606, StringTable.LookupText615 & exception6.Message)
            End Try
        End Sub



        ''' <summary>
        ''' Maps code 8 and code 0 to StringTable text. It indexes md directly, so index must lie
        ''' from 0 to md.Count - 1.
        ''' </summary>
        Private Function GetCompressionMethodName(ByVal md As FileSystem.ZipFile, ByVal index As Integer) As String
            If md(index).CompressionMethod = 8 Then
                Return StringTable.LookupText602
            End If
            If md(index).CompressionMethod = 0 Then
                Return StringTable.LookupText603
            End If
            Return Nothing
        End Function
        '
        ' Properties
        '
        Public ReadOnly Property FileNames() As String
            Get
                Return Me.m_FileNames
            End Get
        End Property

        Public ReadOnly Property FileCount() As Integer
            Get
                Return Me.m_FileCount
            End Get
        End Property

        Public ReadOnly Property LastModifiedDates() As String
            Get
                Return Me.m_LastModifiedDates
            End Get
        End Property

        Public ReadOnly Property CompressionRatio() As String
            Get
                Return Me.m_CompressionRatio
            End Get
        End Property

        Public ReadOnly Property CompressedSize() As String
            Get
                Return Me.m_CompressedSize
            End Get
        End Property

        Public ReadOnly Property UnCompressedSize() As String
            Get
                Return Me.m_UnCompressedSize
            End Get
        End Property

        Public ReadOnly Property CompressionMethod() As String
            Get
                Return Me.m_CompressionMethod
            End Get
        End Property

        '
        ' Nested Types
        '
        Public Enum CompressionMethods As Short
            ' Fields
            Storage = 0
            ''' <summary>
            ''' These values match the literals that GetCompressionMethodName compares against; that
            ''' function tests the numbers directly rather than using this enum.
            ''' </summary>
            Deflated = 8
        End Enum


    End Class

End Namespace
