' Opens a zip package from a file path, pulls one named XML entry into memory and scans its
' elements to fill string fields that read-only properties expose. The constructor drives
' everything: it extracts the entry named by FileSystemStrings.META_XML_FILE, rewinds the copy and
' hands it to ReadProperties. ReadProperties matches element names to fields and sends the
' editing-time text through GetTotalEditingTime. Errors while parsing the XML are logged and not
' thrown. Errors while finding or extracting the entry reach the caller as a plain Exception.
Imports System.IO
Imports Pelvera.Windows.Application.Logging
Imports System.Xml
Imports My.Resources

Namespace FileSystem
Friend Class FSOpenOfficeSpecialPropertyReader

#Region "Filed(s)"

    ''' <summary>
    ''' Each property returns one of these fields, so an element missing from the XML leaves its
    ''' property as String.Empty.
    ''' </summary>
    Private _author As String = String.Empty
    Private _comments As String = String.Empty
    Private _subject As String = String.Empty
    Private _keywords As String = String.Empty
    Private _title As String = String.Empty
    Private _modified As String = String.Empty
    Private _creationDate As String = String.Empty
    Private _revisionNumber As String = String.Empty
    Private _totalEditingTime As String = String.Empty

#End Region

#Region "Private Method(s)"

    ''' <summary>
    ''' Walks every node in document order, including end tags and text nodes. A node whose Name
    ''' matches one of the resource strings has its text copied into the matching field.
    ''' </summary>
    Public Sub ReadProperties(ByVal appStream As MemoryStream)
        Try
            Dim appReader As New XmlTextReader(appStream)
            ' Without a resolver the reader does not fetch external resources, such as a DTD named
            ' in the entry.
            appReader.XmlResolver = Nothing
            Dim element As String = Nothing

            While appReader.Read()

                ' Name is the qualified name, so the prefix in each resource string must match the
                ' document's prefix exactly.
                element = appReader.Name

                Select Case element

                    Case FileSystemStrings.FSOpenOfficePackageCreator

                        ' ReadString returns the element's text and moves the reader past it. If
                        ' the same element occurs twice, the last value wins.
                        _author = appReader.ReadString()

                    Case FileSystemStrings.FSOpenOfficePackageComments

                        _comments = appReader.ReadString()

                    Case FileSystemStrings.FSOpenOfficePackageKeywords

                        _keywords = appReader.ReadString()

                    Case FileSystemStrings.FSOpenOfficePackageTitle

                        _title = appReader.ReadString()

                    Case FileSystemStrings.FSOpenOfficePackageSubject

                        _subject = appReader.ReadString()

                    Case FileSystemStrings.FSOpenOfficePackageSubject

                        _subject = appReader.ReadString()

                    Case FileSystemStrings.FSOpenOfficePackageDateCreated

                        _creationDate = appReader.ReadString()

                    Case FileSystemStrings.FSOpenOfficePackageDate

                        _modified = appReader.ReadString()

                    Case FileSystemStrings.FSOpenOfficePackageTotalEditingTime

                        _totalEditingTime = Me.GetTotalEditingTime(appReader.ReadString())

                    Case FileSystemStrings.FSOpenOfficePackageRevisionNumber

                        _revisionNumber = appReader.ReadString()

                End Select

            End While

        Catch ex As Exception
            ' A parse error ends the scan. Fields already filled keep their values and the rest
            ' stay empty.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(FileSystemStrings.ListViewItemText, FileSystemStrings.FSPackageAppListReadError, _
           FileSystemStrings.FSPackageAppListReadErrorMessage + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Turns the hour and minute letters into separators and strips trailing S characters. For
    ''' example, "2H5M9S" becomes 2, 5 and 9 separated by UI.Literals.Semicolon. Text before the
    ''' first number, and any S that is not at the end, is left as it is.
    ''' </summary>
    Private Function GetTotalEditingTime(ByVal totalEditingTimeReader As String) As String
        Try
            Dim totalEditingTime As String
            Dim changeCharacter() As Char = {"H"c, "M"c}
            Dim i As Integer

            For i = 0 To changeCharacter.Length - 1

                totalEditingTimeReader = totalEditingTimeReader.Replace(changeCharacter(i), UI.Literals.Semicolon)

            Next

            ' TrimEnd removes every trailing S, not just one.
            totalEditingTime = totalEditingTimeReader.TrimEnd("S"c)

            Return totalEditingTime

        Catch ex As Exception

            ErrorLog.ActiveErrorLogWriter.WriteToLog(FileSystemStrings.ListViewItemText, FileSystemStrings.FSPackageZipListingDateReadError, _
             FileSystemStrings.FSPackageZipListingDateReadErrorMessage + ex.Message)

        End Try

        ' Reached only after an exception, so ReadProperties then stores Nothing in
        ' _totalEditingTime.
        Return Nothing
    End Function

#End Region

#Region "Constructor"

    Public Sub New(ByVal filename As String)
        Dim file As ZipFile = Nothing

        ' The Using block closes the file when the constructor finishes, so all reading must
        ' happen inside it.
        Using filestream As New FileStream(filename, FileMode.Open, FileAccess.Read)
        file = ZipFile.ReadZipFile(filestream)

        If Not file Is Nothing Then
            Dim zipfile As ZipEntry = Nothing
            Dim contentsFile As String = FileSystemStrings.META_XML_FILE
            Dim stylesFile As String = FileSystemStrings.APP_XML_META_INF_FILE

            Try
                ' When the entry is absent, nothing is read and every property stays empty.
                If file.EntryFileNames.Contains(contentsFile) Then
                    zipfile = file(contentsFile)
                    If Not zipfile Is Nothing Then
                        Dim appstream As New MemoryStream()
                        zipfile.Extract(appstream)
                        ' The copy is rewound so the XML reader starts at the first byte instead
                        ' of where writing stopped.
                        appstream.Position = 0
                        Me.ReadProperties(appstream)
                        zipfile = Nothing
                    End If
                End If
            Catch ex As Exception
                ' Only the message is passed on; ReadProperties catches its own parse errors, so
                ' they never reach here.
                Throw New Exception(ex.Message)
            End Try
        End If
        End Using
    End Sub

#End Region

#Region "Public Propery(Get) Method(s)"

    Public ReadOnly Property Author() As String
        Get
            Return _author
        End Get
    End Property

    Public ReadOnly Property Title() As String
        Get
            Return _title
        End Get
    End Property

    Public ReadOnly Property Keywords() As String
        Get
            Return _keywords
        End Get
    End Property

    Public ReadOnly Property Comment() As String
        Get
            Return _comments
        End Get
    End Property

    Public ReadOnly Property Modified() As String
        Get
            Return _modified
        End Get
    End Property

    Public ReadOnly Property CreationDate() As String
        Get
            Return _creationDate
        End Get
    End Property

    Public ReadOnly Property RevisionNumber() As String
        Get
            Return _revisionNumber
        End Get
    End Property

    ''' <summary>
    ''' This can be Nothing when GetTotalEditingTime failed.
    ''' </summary>
    Public ReadOnly Property TotalEditingTime() As String
        Get
            Return _totalEditingTime
        End Get
    End Property

#End Region

End Class
End Namespace
