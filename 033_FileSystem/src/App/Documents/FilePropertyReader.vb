' Reads metadata from many file kinds and returns it as summary or advanced property objects, or
' as dictionaries keyed by StringTable text. Each public entry point lowercases the extension and
' matches it against the private format enums by member name. It then hands the path to one
' reader: bitmap property items for images, tag readers for audio, a shared package reader for XML
' packages, and COM structured-storage property sets for the rest. Readers fill a new
' FilePropertyReader through its private interface properties, and SummaryEnum or AdvancedEnum
' flatten that object. m_Bitmap is scratch state during image reads, and m_PackageReader must be
' assigned before package reads; close clears it.
Imports Pelvera.Windows.Application.Logging

Imports System.IO
Imports System.Drawing
Imports System.Drawing.Imaging

Imports System.Text

Namespace App.Documents
''' <summary>
''' Summary properties reading class.
''' </summary>
Partial Friend Class FilePropertyReader
    Implements FileSystem.IFSSummaryProperties, FileSystem.IFSAdvancedProperties
#Region "Private Constants"
    ''' <summary>
    ''' Equals the literal 1 that the two property-set loops store in PropSpec.ulKind before each
    ''' ReadMultiple call, which selects a property by its numeric id rather than by name.
    ''' </summary>
    Private Const PropertyKindId As Integer = 1
#End Region

#Region "Enums"
    ''' <summary>
    ''' AI Document Object
    ''' </summary>
    Private Enum AiDocument
        ''' <summary>
        ''' Lookup against these enums goes by member name through Enum.IsDefined, so a one-member
        ''' enum like this is simply a set holding one lowercase extension; the value 0 plays no
        ''' part in matching.
        ''' </summary>
        ai = 0
    End Enum
    ''' <summary>
    ''' EML Object file format
    ''' </summary>
    Private Enum EmlFileFormats
        ''' <summary>
        ''' Only GetSpecialPropertiesInfo tests this set, sending .eml files to GetEmlInfo;
        ''' GetSummaryProperties has no eml branch, so such files reach ReadSummaryInformation
        ''' there.
        ''' </summary>
        eml = 0
    End Enum
    ''' <summary>
    ''' Image Summary PropertyIds
    ''' </summary>
    Private Enum ImageTagNames
        ''' <summary>
        ''' These hex ids match the decimal literals that ReadImageSummary passes to the property
        ''' getters. &amp;H9C9B is 9×4096 + 12×256 + 9×16 + 11 = 40091, the Title id, and Comments,
        ''' Author, Keywords and Subject follow as 40092 to 40095.
        ''' </summary>
        Title = &H9C9B
        Author = &H9C9D
        Subject = &H9C9F
        Keywords = &H9C9E
        Comments = &H9C9C
        ''' <summary>
        ''' &amp;H131 is 1×256 + 3×16 + 1 = 305, the id read for ApplicationName; unlike the five
        ''' ids above, it is decoded as ASCII rather than UTF-16.
        ''' </summary>
        ApplicationName = &H131
    End Enum
    ''' <summary>
    ''' Image Object File Formats
    ''' </summary>
    Private Enum ImageFileFormats
        ''' <summary>
        ''' Extensions in this set go to ReadImageSummary and GetExifInfo. Member names must stay
        ''' lowercase, since callers lowercase the extension before the name lookup, and the numeric
        ''' values are not used in matching.
        ''' </summary>
        bmp = 0
        jpg = 1
        tiff = 2
        tif = 3
        png = 4
        gif = 5
        thm = 6
        dxf = 7
        ico = 8
        ''' <summary>
        ''' Both jpeg and jpg, and tif and tiff above, are listed because the lookup is an exact
        ''' name match; "jpeg" would not match a jpg member.
        ''' </summary>
        jpeg = 9
    End Enum
    ''' <summary>
    ''' Metafile File Formats
    ''' </summary>
    Private Enum MetaFileFormats
        ''' <summary>
        ''' Tested only in GetSpecialPropertiesInfo. Since emf and wmf are absent from
        ''' ImageFileFormats, GetSummaryProperties sends them to ReadSummaryInformation instead of
        ''' the bitmap reader.
        ''' </summary>
        emf = 0
        wmf = 1
    End Enum
    ''' <summary>
    '''MHT File Format
    ''' </summary>
    Private Enum MhtFileFormat
        mht = 0
    End Enum
    ''' <summary>
    '''MP3 File Format
    ''' </summary>
    Private Enum Mp3FileFormats
        ''' <summary>
        ''' mp3 is matched in both entry points: ReadMp3Summary for the summary set and GetMp3Info
        ''' for the special dictionary.
        ''' </summary>
        mp3 = 0
    End Enum
    ''' <summary>
    ''' MSG File Object Formats
    ''' </summary>
    Private Enum MsgFileFormats
        ''' <summary>
        ''' msg and oft both lead to GetMsgInfo; the reader is chosen by extension alone, not by the
        ''' file contents.
        ''' </summary>
        msg = 0
        oft = 1
    End Enum
    ''' <summary>
    ''' Package File Formats
    ''' </summary>
    Private Enum PackageFileFormats
        ''' <summary>
        ''' zip and xps are special-property formats only, read by GetPackageInfo. They are not in
        ''' XmlFileFormats, so summary and advanced requests for them take the structured-storage or
        ''' hy paths.
        ''' </summary>
        zip = 0
        xps = 1
    End Enum
    ''' <summary>
    '''Pdf File Formats
    ''' </summary>
    Private Enum PdfFileFormats
        pdf = 0
    End Enum
    ''' <summary>
    '''PSD Document Object
    ''' </summary>
    Private Enum PsdDocument
        ''' <summary>
        ''' psd goes to GetPsdInfo from GetSpecialPropertiesInfo; no summary branch names it.
        ''' </summary>
        psd = 0
    End Enum
    ''' <summary>
    '''Url File Format
    ''' </summary>
    Private Enum UrlFileFormat
        ''' <summary>
        ''' url goes to GetUrlInfo from GetSpecialPropertiesInfo.
        ''' </summary>
        url = 0
    End Enum
    ''' <summary>
    '''Visio File Formats
    ''' </summary>
    Private Enum VisioFileFormats
        ''' <summary>
        ''' This set is tested last in GetSpecialPropertiesInfo, after the plain string comparisons,
        ''' and its matches are passed to hq. fennodex is a member name like any other and matches
        ''' an extension spelled exactly that way.
        ''' </summary>
        vsd = 0
        fennodex = 1
    End Enum
    ''' <summary>
    '''Wmav File Formats
    ''' </summary>
    Private Enum WmavFileFormats
        ''' <summary>
        ''' wma and wmv share one tag reader in both entry points: ReadWmaSummary for summaries and
        ''' GetWmaInfo for the special dictionary.
        ''' </summary>
        wma = 0
        wmv = 1
    End Enum
    ''' <summary>
    '''Xml File Format
    ''' </summary>
    Private Enum XmlFileFormats
        ''' <summary>
        ''' Extensions here go to the shared package reader for both summary and advanced
        ''' properties, including pub and wpd, which sit in this set with the other package names.
        ''' GetSpecialPropertiesInfo does not test this set.
        ''' </summary>
        docx = 0
        pptx = 1
        xlsx = 2
        xltx = 3
        potx = 4
        ppsx = 5
        dotx = 6
        docm = 7
        dotm = 8
        xlsb = 9
        xlsm = 10
        pub = 11
        wpd = 12
    End Enum
#End Region
#Region "Summary Property Strings"
    ''' <summary>
    ''' These extension constants keep the leading dot, the form Path.GetExtension returns, so they
    ''' compare directly with its lowercased output without trimming.
    ''' </summary>
    Private Const OdgExtension As String = ".odg"
    Private Const OdtExtension As String = ".odt"
    Private Const OdpExtension As String = ".odp"
    Private Const OdsExtension As String = ".ods"
    Private Const OttExtension As String = ".ott"
#End Region

#Region "Private Variables"

    ''' <summary>
    ''' Holds the bitmap opened by ReadImageSummary. HasProperty, GetUnicodeProperty and
    ''' GetAsciiProperty read it, so they are valid only between the Image.FromFile call and the
    ''' Dispose at the end of ReadImageSummary. Because it is a field, one instance must not read
    ''' two images at once.
    ''' </summary>
    Private m_Bitmap As Bitmap
    Private m_Metafile As Metafile
    ''' <summary>
    ''' Package reader used by ReadPackageSummary and ReadPackageAdvancedProperties. It must be
    ''' assigned before either of them runs, and close sets it to Nothing, so close belongs after
    ''' the last package read.
    ''' </summary>
    Private m_PackageReader As DocumentProperties
    ''' <summary>
    ''' Source for ReadUnicodeChars, which reads two bytes per character from the current position;
    ''' it must be open and positioned at the characters before that call.
    ''' </summary>
    Private m_BinaryReader As System.IO.BinaryReader
#End Region

#Region "Summary Property Variables"
    Private m_StorageGuid As Guid
    Private m_PropertySetGuid As Guid
    Private m_InterfaceGuid As Guid

    ''' <summary>
    ''' The summary fields below are filled by the readers through the interface properties. A field
    ''' that a reader never sets keeps its type default: Nothing for strings, 0 for numbers and
    ''' Date's default for dates. SummaryEnum returns those defaults as values.
    ''' </summary>
    Private m_Title As String
    Private m_Subject As String
    Private m_Author As String
    Private m_Keywords As String
    Private m_Comments As String
    Private m_Template As String
    Private m_LastAuthor As String
    Private m_RevisionNumber As String
    ''' <summary>
    ''' Stored as Date although the TotalEditingTime property is typed Object; the setter converts
    ''' with CDate.
    ''' </summary>
    Private m_TotalEditingTime As Date
    Private m_EditTime As Date
    Private m_LastPrintedTime As Date
    Private m_CreationTime As Date
    Private m_LastSaveTime As Date
    Private m_PageCount As Integer
    Private m_WordCount As Integer
    Private m_CharacterCount As Integer
    ''' <summary>
    ''' Typed Object because the structured-storage readers store the whole FileSystem.Variant here
    ''' rather than a decoded image.
    ''' </summary>
    Private m_Thumbnail As Object
    Private m_ApplicationName As String
    Private m_Security As Integer
    Private m_Category As String
    Private m_ExtraText As String
    Private m_PresentationFormat As String
    Private m_ByteCount As Integer
    Private m_LineCount As Integer
    Private m_ParagraphCount As Integer
    Private m_SlideCount As Integer
    Private m_NoteCount As Integer
    Private m_HiddenCount As Integer
    Private m_MultiMediaClipCount As Integer
    Private m_ExtraCount As Integer
    Private m_ExtraValue As Integer
    Private m_Manager As String
    Private m_Company As String
    ''' <summary>
    ''' LinksDirty has an interface property but no entry in AdvancedEnum, so it is reachable only
    ''' through IFSAdvancedProperties.LinksDirty.
    ''' </summary>
    Private m_LinksDirty As Boolean
    Private m_CharacterCountWithSpaces As Integer
#End Region

#Region "Get PropertySet Dictionary"
    ''' <summary>
    ''' Builds a new dictionary on each call from the current field values, keyed by StringTable
    ''' text. Title, Subject, Author, Keywords and Comments have no entry here; they are read
    ''' through the interface properties. Call it on the object returned by GetSummaryProperties,
    ''' since the readers fill that new instance, not the one they were called on.
    ''' </summary>
    Public Function SummaryEnum() As IDictionary(Of String, Object) Implements FileSystem.IFSSummaryProperties.SummaryEnum
        Try
            Dim dic As IDictionary(Of String, Object) = New Dictionary(Of String, Object)
            ' Dictionary.Add throws ArgumentException if two StringTable calls return the same
            ' text, so every key in this method must be distinct; the catch then rethrows.
            dic.Add(StringTable.Τ(), m_ApplicationName)
            dic.Add(StringTable.Υ(), m_CharacterCount)
            dic.Add(StringTable.Φ(), m_CreationTime)
            dic.Add(StringTable.Χ(), m_EditTime)
            dic.Add(StringTable.Ψ(), m_LastAuthor)
            dic.Add(StringTable.Ω(), m_LastPrintedTime)
            dic.Add(StringTable.Ϊ(), m_LastSaveTime)
            dic.Add(StringTable.Ϋ(), m_PageCount)
            dic.Add(StringTable.ά(), m_RevisionNumber)
            dic.Add(StringTable.έ(), m_Security)
            ' LookupText025 with m_Manager also appears in AdvancedEnum, so the manager value
            ' shows in both dictionaries under the same key.
            dic.Add(StringTable.LookupText025(), m_Manager)
            dic.Add(StringTable.LookupText017(), m_Template)
            ' The thumbnail goes in as the stored object with no decoding; when it came from a
            ' property set, that object is a FileSystem.Variant.
            dic.Add(StringTable.ή(), m_Thumbnail)
            dic.Add(StringTable.ί(), m_TotalEditingTime)
            dic.Add(StringTable.ΰ(), m_WordCount)
            Return dic
        Catch ex As Exception
            ' Rethrown as a plain Exception that carries only the message; the original exception
            ' type and inner exception are not passed on. Most methods here use this pattern,
            ' while ReadImageSummary, GetMsgInfo and GetSpecialPropertiesInfo handle failure
            ' differently.
            Throw New Exception(ex.Message)
        End Try
    End Function

#End Region

#Region "IFSSummaryProperty Interface Implementation"
    ''' <summary>
    ''' The interface properties are Private, so outside code reaches them only through
    ''' IFSSummaryProperties. Code in this class sets them on other instances, which VB allows for
    ''' members of the same class; that is how the readers fill a new FilePropertyReader and return
    ''' it as the interface.
    ''' </summary>
    Private Property Title() As String Implements FileSystem.IFSSummaryProperties.Title
        Get
            Return m_Title
        End Get
        Set(ByVal value As String)
            m_Title = value
        End Set
    End Property
    Private Property ApplicationName() As String Implements FileSystem.IFSSummaryProperties.ApplicationName
        Get
            Return m_ApplicationName
        End Get
        Set(ByVal value As String)
            m_ApplicationName = value
        End Set
    End Property
    Private Property Author() As String Implements FileSystem.IFSSummaryProperties.Author
        Get
            Return m_Author
        End Get
        Set(ByVal value As String)
            m_Author = value
        End Set
    End Property

    ''' <summary>
    ''' Counts are plain Integer fields with no range check; whatever value a reader obtains is
    ''' stored as is.
    ''' </summary>
    Private Property CharacterCount() As Integer Implements FileSystem.IFSSummaryProperties.CharacterCount
        Get
            Return m_CharacterCount
        End Get
        Set(ByVal value As Integer)
            m_CharacterCount = value
        End Set
    End Property

    Private Property Comments() As String Implements FileSystem.IFSSummaryProperties.Comments
        Get
            Return m_Comments
        End Get
        Set(ByVal value As String)
            m_Comments = value
        End Set
    End Property

    Private Property CreationTime() As Date Implements FileSystem.IFSSummaryProperties.CreationTime
        Get
            Return m_CreationTime
        End Get
        Set(ByVal value As Date)
            m_CreationTime = value
        End Set
    End Property

    Private Property EditTime() As Date Implements FileSystem.IFSSummaryProperties.EditTime
        Get
            Return m_EditTime
        End Get
        Set(ByVal value As Date)
            m_EditTime = value
        End Set
    End Property

    Private Property Keywords() As String Implements FileSystem.IFSSummaryProperties.Keywords
        Get
            Return m_Keywords
        End Get
        Set(ByVal value As String)
            m_Keywords = value
        End Set
    End Property

    Private Property LastAuthor() As String Implements FileSystem.IFSSummaryProperties.LastAuthor
        Get
            Return m_LastAuthor
        End Get
        Set(ByVal value As String)
            m_LastAuthor = value
        End Set
    End Property

    Private Property LastPrintedTime() As Date Implements FileSystem.IFSSummaryProperties.LastPrintedTime
        Get
            Return m_LastPrintedTime
        End Get
        Set(ByVal value As Date)
            m_LastPrintedTime = value
        End Set
    End Property

    Private Property LastSaveTime() As Date Implements FileSystem.IFSSummaryProperties.LastSaveTime
        Get
            Return m_LastSaveTime
        End Get
        Set(ByVal value As Date)
            m_LastSaveTime = value
        End Set
    End Property

    Private Property PageCount() As Integer Implements FileSystem.IFSSummaryProperties.PageCount
        Get
            Return m_PageCount
        End Get
        Set(ByVal value As Integer)
            m_PageCount = value
        End Set
    End Property


    Private Property RevisionNumber() As String Implements FileSystem.IFSSummaryProperties.RevisionNumber
        Get
            Return m_RevisionNumber
        End Get
        Set(ByVal value As String)
            m_RevisionNumber = value
        End Set
    End Property
    Private Property Security() As Integer Implements FileSystem.IFSSummaryProperties.Security
        Get
            Return m_Security
        End Get
        Set(ByVal value As Integer)
            m_Security = value
        End Set
    End Property

    Private Property Subject() As String Implements FileSystem.IFSSummaryProperties.Subject
        Get
            Return m_Subject
        End Get
        Set(ByVal value As String)
            m_Subject = value
        End Set
    End Property

    Private Property Template() As String Implements FileSystem.IFSSummaryProperties.Template
        Get
            Return m_Template
        End Get
        Set(ByVal value As String)
            m_Template = value
        End Set
    End Property
    Private Property Thumbnail() As Object Implements FileSystem.IFSSummaryProperties.Thumbnail
        Get
            Return m_Thumbnail
        End Get
        Set(ByVal value As Object)
            m_Thumbnail = value
        End Set
    End Property

    ''' <summary>
    ''' Typed Object to match the interface; the getter returns the stored Date boxed.
    ''' </summary>
    Private Property TotalEditingTime() As Object Implements FileSystem.IFSSummaryProperties.TotalEditingTime
        Get
            Return m_TotalEditingTime
        End Get
        Set(ByVal value As Object)
            ' CDate accepts a Date or any convertible value. Nothing gives Date's default value,
            ' and a string that does not parse as a date throws InvalidCastException.
            m_TotalEditingTime = CDate(value)
        End Set
    End Property

    Private Property WordCount() As Integer Implements FileSystem.IFSSummaryProperties.WordCount
        Get
            Return m_WordCount
        End Get
        Set(ByVal value As Integer)
            m_WordCount = value
        End Set
    End Property

#End Region

#Region "Get Advanced PropertySet Dictionary"
    ''' <summary>
    ''' Builds a fresh dictionary of the advanced fields on each call, keyed by StringTable text. As
    ''' with SummaryEnum, a duplicate key would make Add throw, and values not set by a reader
    ''' appear as their type defaults.
    ''' </summary>
    Public Function AdvancedEnum() As IDictionary(Of String, Object) Implements FileSystem.IFSAdvancedProperties.AdvancedEnum
        Try
            Dim dic As IDictionary(Of String, Object) = New Dictionary(Of String, Object)
            dic.Add(StringTable.Η(), m_Category)
            dic.Add(StringTable.Ή(), m_PresentationFormat)
            dic.Add(StringTable.Θ(), m_ByteCount)
            dic.Add(StringTable.Ι(), m_LineCount)
            dic.Add(StringTable.Κ(), m_ParagraphCount)
            dic.Add(StringTable.Λ(), m_SlideCount)
            dic.Add(StringTable.Μ(), m_NoteCount)
            dic.Add(StringTable.Ξ(), m_HiddenCount)
            dic.Add(StringTable.Ο(), m_MultiMediaClipCount)
            dic.Add(StringTable.Π(), m_ExtraCount)
            ' Same key and field as the manager entry in SummaryEnum.
            dic.Add(StringTable.LookupText025(), m_Manager)
            dic.Add(StringTable.LookupText026(), m_Company)
            dic.Add(StringTable.Σ(), m_CharacterCountWithSpaces)
            Return dic
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

#End Region

#Region "IFSAdvancedProperty Inferface Implementation"
    Private Property Category() As String Implements FileSystem.IFSAdvancedProperties.Category
        Get
            Return m_Category
        End Get
        Set(ByVal value As String)
            m_Category = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the other interface properties this one is Public, so it can also be read and set
    ''' directly on a FilePropertyReader reference.
    ''' </summary>
    Public Property PresentationFormat() As String Implements FileSystem.IFSAdvancedProperties.PresentationFormat
        Get
            Return m_PresentationFormat
        End Get
        Set(ByVal value As String)
            m_PresentationFormat = value
        End Set
    End Property

    Private Property ByteCount() As Integer Implements FileSystem.IFSAdvancedProperties.ByteCount
        Get
            Return m_ByteCount
        End Get
        Set(ByVal value As Integer)
            m_ByteCount = value
        End Set
    End Property
    Private Property LineCount() As Integer Implements FileSystem.IFSAdvancedProperties.LineCount
        Get
            Return m_LineCount
        End Get
        Set(ByVal value As Integer)
            m_LineCount = value
        End Set
    End Property
    Private Property ParagraphCount() As Integer Implements FileSystem.IFSAdvancedProperties.ParagraphCount
        Get
            Return m_ParagraphCount
        End Get
        Set(ByVal value As Integer)
            m_ParagraphCount = value
        End Set
    End Property
    Private Property SlideCount() As Integer Implements FileSystem.IFSAdvancedProperties.SlideCount
        Get
            Return m_SlideCount
        End Get
        Set(ByVal value As Integer)
            m_SlideCount = value
        End Set
    End Property
    Private Property NoteCount() As Integer Implements FileSystem.IFSAdvancedProperties.NoteCount
        Get
            Return m_NoteCount
        End Get
        Set(ByVal value As Integer)
            m_NoteCount = value
        End Set
    End Property
    Private Property HiddenCount() As Integer Implements FileSystem.IFSAdvancedProperties.HiddenCount
        Get
            Return m_HiddenCount
        End Get
        Set(ByVal value As Integer)
            m_HiddenCount = value
        End Set
    End Property
    Private Property MultiMediaClipCount() As Integer Implements FileSystem.IFSAdvancedProperties.MultiMediaClipCount
        Get
            Return m_MultiMediaClipCount
        End Get
        Set(ByVal value As Integer)
            m_MultiMediaClipCount = value
        End Set
    End Property
    Private Property Manager() As String Implements FileSystem.IFSAdvancedProperties.Manager
        Get
            Return m_Manager
        End Get
        Set(ByVal value As String)
            m_Manager = value
        End Set
    End Property
    ''' <summary>
    ''' Comapany is the interface member's spelling and must match it for Implements to compile. It
    ''' backs m_Company, which AdvancedEnum lists under LookupText026.
    ''' </summary>
    Private Property Comapany() As String Implements FileSystem.IFSAdvancedProperties.Comapany
        Get
            Return m_Company
        End Get
        Set(ByVal value As String)
            m_Company = value
        End Set
    End Property

    ''' <summary>
    ''' Not listed in AdvancedEnum; reachable only through this interface property.
    ''' </summary>
    Private Property LinksDirty() As Boolean Implements FileSystem.IFSAdvancedProperties.LinksDirty
        Get
            Return m_LinksDirty
        End Get
        Set(ByVal value As Boolean)
            m_LinksDirty = value
        End Set
    End Property

    Private Property CharacterCountWithSpaces() As Integer Implements FileSystem.IFSAdvancedProperties.CharacterCountWithSpaces
        Get
            Return m_CharacterCountWithSpaces
        End Get
        Set(ByVal value As Integer)
            m_CharacterCountWithSpaces = value
        End Set
    End Property


#End Region

#Region "Get Summary Properties"
    ''' <summary>
    ''' Gets the summary properties of a given file
    ''' </summary>
    Public Function GetSummaryProperties(ByVal filename As String) As FileSystem.IFSSummaryProperties
        ' Tests run in a fixed order and the first match returns: image, then wma/wmv, then the
        ' XML package set, then mp3. Any other extension falls to the structured-storage reader.
        ' For example, "Notes.DOCX" becomes "docx", misses the image and audio sets and goes to
        ' ReadPackageSummary, while "Old.doc" matches none and goes to ReadSummaryInformation.
        Try
            ' The extension is lowercased and its dot removed so it can be matched against enum
            ' member names. IsDefined compares names case-sensitively. For example, "Photo.JPG"
            ' gives ".JPG", then ".jpg", then "jpg", which matches ImageFileFormats.jpg. A file
            ' with no extension gives "", which matches no member.
            If [Enum].IsDefined(GetType(ImageFileFormats), LCase(Path.GetExtension(filename)).TrimStart("."c)) Then
                '   Reads the Image file
                Return ReadImageSummary(filename)
            End If
            ' Takes the tag reader path; only title, artist and description are mapped, see
            ' ReadWmaSummary.
            If [Enum].IsDefined((GetType(WmavFileFormats)), LCase(Path.GetExtension(filename)).TrimStart("."c)) Then
                '   Reads the WMV AND WMA file
                Return ReadWmaSummary(filename)
            End If
            ' Depends on m_PackageReader being assigned. Unlike the other branches, this returns
            ' the package reader's own SummaryProperties object rather than a new
            ' FilePropertyReader.
            If [Enum].IsDefined((GetType(XmlFileFormats)), LCase(Path.GetExtension(filename)).TrimStart("."c)) Then
                '   Reads the XML file
                Return ReadPackageSummary(filename)
            End If
            ' Returns a new FilePropertyReader filled from the mp3 tags.
            If [Enum].IsDefined((GetType(Mp3FileFormats)), LCase(Path.GetExtension(filename)).TrimStart("."c)) Then
                '   Reads the Mp3 file
                Return ReadMp3Summary(filename)
            End If
            '   Reads the summary information stream of the other
            '   files
            Return ReadSummaryInformation(filename)
        Catch ex As Exception
            ' Rewraps any reader failure, including a failed structured-storage open, as a plain
            ' Exception with the same message.
            Throw New Exception(ex.Message)
        End Try
    End Function

#End Region

#Region "Get Advanced Property Function"
    ''' <summary>
    ''' Advanced properties come from two sources only: the package reader for XmlFileFormats
    ''' extensions and hy for everything else. There is no image or audio branch here.
    ''' </summary>
    Public Function GetAdvancedSummaryProperties(ByVal filename As String) As FileSystem.IFSAdvancedProperties

        Try
            ' Only XmlFileFormats members go to the package reader. Every other extension, and a
            ' name with no extension, takes the other paths.
            If [Enum].IsDefined(GetType(XmlFileFormats), LCase(Path.GetExtension(filename)).TrimStart("."c)) Then
                Return ReadPackageAdvancedProperties(filename)
            End If
            ' The result of hy is returned unchanged; an exception from it is caught and rethrown
            ' with its message only.
            Return hy(filename)
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

#End Region

#Region "Get Special Properties"


    ''' <summary>
    ''' Returns a format-specific dictionary of extra details, keyed by StringTable text, or
    ''' Nothing. The extension is matched first against the enum sets in the order below, then
    ''' against five StringTable strings, then against VisioFileFormats, and the first match wins.
    ''' Any failure, in matching or in a reader, is caught and returns Nothing, so Nothing means
    ''' either no match or a failed read.
    ''' </summary>
    Public Function GetSpecialPropertiesInfo(ByVal filename As String) As IDictionary(Of String, Object)
        Try
            ' Remove(0, 1) drops the first character, which is the dot. For "Scan.JPG", ".JPG"
            ' becomes ".jpg" and then "jpg", which matches ImageFileFormats.jpg and goes to
            ' GetExifInfo. For a name with no extension Path.GetExtension gives an empty string,
            ' Remove throws, and the catch turns that into Nothing.
            If [Enum].IsDefined(GetType(ImageFileFormats), LCase(Path.GetExtension(filename)).Remove(0, 1)) Then
                Return GetExifInfo(filename)
            End If
            If [Enum].IsDefined(GetType(EmlFileFormats), LCase(Path.GetExtension(filename)).Remove(0, 1)) Then
                Return GetEmlInfo(filename)
            End If
            If [Enum].IsDefined(GetType(MsgFileFormats), LCase(Path.GetExtension(filename)).Remove(0, 1)) Then
                Return GetMsgInfo(filename)
            End If
            If [Enum].IsDefined(GetType(MetaFileFormats), LCase(Path.GetExtension(filename)).Remove(0, 1)) Then
                Return GetMetafileInfo(filename)
            End If
            If [Enum].IsDefined(GetType(PdfFileFormats), LCase(Path.GetExtension(filename)).Remove(0, 1)) Then
                Return GetPdfInfo(filename)
            End If
            If [Enum].IsDefined((GetType(WmavFileFormats)), LCase(Path.GetExtension(filename)).Remove(0, 1)) Then
                Return GetWmaInfo(filename)
            End If
            If [Enum].IsDefined(GetType(PsdDocument), LCase(Path.GetExtension(filename)).Remove(0, 1)) Then
                Return GetPsdInfo(filename)
            End If
            If [Enum].IsDefined((GetType(Mp3FileFormats)), LCase(Path.GetExtension(filename)).Remove(0, 1)) Then
                Return GetMp3Info(filename)
            End If
            If [Enum].IsDefined((GetType(AiDocument)), LCase(Path.GetExtension(filename)).Remove(0, 1)) Then
                Return GetAiInfo(filename)
            End If
            If [Enum].IsDefined((GetType(UrlFileFormat)), LCase(Path.GetExtension(filename)).Remove(0, 1)) Then
                Return GetUrlInfo(filename)
            End If
            If [Enum].IsDefined((GetType(MhtFileFormat)), LCase(Path.GetExtension(filename)).Remove(0, 1)) Then
                Return GetMhtInfo(filename)
            End If
            If [Enum].IsDefined(GetType(PackageFileFormats), LCase(Path.GetExtension(filename)).Remove(0, 1)) Then
                Return GetPackageInfo(filename)
            End If
            ' These comparisons keep the dot, so each StringTable entry must hold a lowercase
            ' extension with its leading dot to match. String.Equals with two strings is ordinal
            ' and case-sensitive.
            If (String.Equals(StringTable.LookupText586(), LCase(Path.GetExtension(filename)))) Then
                Return GetDocInfo(filename)
            End If
            If (String.Equals(StringTable.LookupText587(), LCase(Path.GetExtension(filename)))) Then
                Return GetPptInfo(filename)
            End If
            If (String.Equals(StringTable.LookupText588(), LCase(Path.GetExtension(filename)))) Then
                Return GetXlInfo(filename)
            End If
            If (String.Equals(StringTable.LookupText589(), LCase(Path.GetExtension(filename)))) Then
                Return GetDocumentPropertyInfo(filename)
            End If
            If (String.Equals(StringTable.LookupText590(), LCase(Path.GetExtension(filename)))) Then
                Return GetVsoInfo(filename)
            End If
            ' Reached only when no earlier test matched, so an extension that is both here and in
            ' a StringTable comparison above goes to the earlier reader.
            If [Enum].IsDefined(GetType(VisioFileFormats), LCase(Path.GetExtension(filename)).Remove(0, 1)) Then
                Return hq(filename)
            End If
            ' No known extension gives Nothing, not an empty dictionary.
            Return Nothing
        Catch
            ' The bare Catch takes every exception without logging it, and Nothing is returned for
            ' each failure.
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Function To Get Metafile Information
    ''' </summary>
    ''' <param name="filepath">Metafile</param>
    ''' <returns>Returns Dictionary containing Column Header as Key and 
    ''' details as Values</returns>
    Private Function GetMetafileInfo(ByVal filepath As String) As IDictionary(Of String, Object)
        ' Reads image-like facts from a metafile through MetafileInfo. Width, height, dimensions,
        ' both resolutions and frame count use the same keys as the matching entries in
        ' GetExifInfo, so those facts carry the same header text across formats.
        Dim objDictionary As IDictionary(Of String, Object)
        Try
            objDictionary = New Dictionary(Of String, Object)

            Dim emfInfo As MetafileInfo = New MetafileInfo(filepath)
            objDictionary.Add(StringTable.LookupText526(), emfInfo.Width)
            objDictionary.Add(StringTable.LookupText461(), emfInfo.Height)
            objDictionary.Add(StringTable.LookupText405(), emfInfo.Dimensions)
            objDictionary.Add(StringTable.LookupText524(), emfInfo.VerticalResolution)
            objDictionary.Add(StringTable.LookupText462(), emfInfo.HorizontalResolution)
            objDictionary.Add(StringTable.LookupText427(), emfInfo.FrameCount)
            objDictionary.Add(StringTable.LookupText391(), emfInfo.PixelFormat.ToString)
            Return objDictionary

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

#Region "Psd"

    ''' <summary>
    ''' PSD Function To Get Information
    ''' </summary>
    ''' <param name="filepath">PSD File</param>
    ''' <returns>Returns Dictionary containing Column Header as Key and 
    ''' details as Values</returns>
    Private Function GetPsdInfo(ByVal filepath As String) As IDictionary(Of String, Object)
        ' Reads size, resolution, dates and creating software through PhotoMetadata. The first
        ' five keys match GetExifInfo's keys for the same facts, and the two date keys and the
        ' software key are shared with GetAiInfo.
        Dim objDictionary As IDictionary(Of String, Object)
        Try
            objDictionary = New Dictionary(Of String, Object)
            Dim PD As PhotoMetadata = New PhotoMetadata(filepath)
            objDictionary.Add(StringTable.LookupText526(), PD.Width)
            objDictionary.Add(StringTable.LookupText461(), PD.Height)
            objDictionary.Add(StringTable.LookupText462(), PD.HorizontalResolution)
            objDictionary.Add(StringTable.LookupText524(), PD.VerticalResolution)
            objDictionary.Add(StringTable.LookupText405(), PD.Dimensions)
            objDictionary.Add(StringTable.LookupText583(), PD.DateTimeOriginal)
            objDictionary.Add(StringTable.LookupText584(), PD.DateTimeModified)
            objDictionary.Add(StringTable.LookupText400(), PD.CreationSoftware)
            Return objDictionary
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

#End Region

#Region "Ai"

    ''' <summary>
    ''' AI File Function To Get Information
    ''' </summary>
    ''' <param name="filepath">AI File</param>
    ''' <returns>Returns Dictionary containing Column Header as Key and 
    ''' details as Values</returns>
    Private Function GetAiInfo(ByVal filepath As String) As IDictionary(Of String, Object)
        ' AI files give only dates, creating software and a metadata date through AiReader; no
        ' size keys are written.
        Dim objDictionary As IDictionary(Of String, Object)
        Try
            objDictionary = New Dictionary(Of String, Object)
            Dim PD As AiReader = New AiReader(filepath)
            objDictionary.Add(StringTable.LookupText583(), PD.DateTimeOriginal)
            objDictionary.Add(StringTable.LookupText584(), PD.DateTimeModified)
            objDictionary.Add(StringTable.LookupText400(), PD.CreationSoftware)
            objDictionary.Add(StringTable.LookupText585(), PD.MetadataDate)
            Return objDictionary
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

#End Region

#Region "Image Exif Function"

    ''' <summary>
    ''' Copies 195 EXIF and TIFF fields from ExifReader into one dictionary. A throw from any
    ''' property read loses the whole dictionary: the exception is rewrapped here, and
    ''' GetSpecialPropertiesInfo turns it into Nothing. The reader is released in Finally on both
    ''' success and failure.
    ''' </summary>
    Private Function GetExifInfo(ByVal filepath As String) As IDictionary(Of String, Object)
        Dim objDictionary As IDictionary(Of String, Object) = New Dictionary(Of String, Object)
        Dim expFile As ExifReader = Nothing
        Try
            ' Created inside the Try, with the variable declared outside as Nothing, so the
            ' Finally block can test and dispose it however the method exits.
            expFile = New ExifReader(filepath)
            objDictionary.Add(StringTable.LookupText390(), expFile.Artist)
            ' Values passed through ToString, here and below, are stored as text rather than as
            ' their original type.
            objDictionary.Add(StringTable.LookupText391(), expFile.BitsPerSample.ToString)
            objDictionary.Add(StringTable.LookupText392(), expFile.Brightness)
            objDictionary.Add(StringTable.LookupText393(), expFile.CellHeight)
            objDictionary.Add(StringTable.LookupText394(), expFile.CellWidth)
            ' Only the length of the chrominance array is stored, not its contents; Luminance
            ' further down is handled the same way.
            objDictionary.Add(StringTable.LookupText395(), expFile.chrominance.Length)
            objDictionary.Add(StringTable.LookupText396(), expFile.ColorRepresentation)
            objDictionary.Add(StringTable.LookupText397(), expFile.CompBPP)
            objDictionary.Add(StringTable.LookupText398(), expFile.CompConfig)
            objDictionary.Add(StringTable.LookupText399(), expFile.Compression)
            objDictionary.Add(StringTable.LookupText364(), expFile.Copyright)
            objDictionary.Add(StringTable.LookupText400(), expFile.CreationSoftware)
            objDictionary.Add(StringTable.LookupText401(), expFile.DateTimeDigitized)
            objDictionary.Add(StringTable.LookupText402(), expFile.DateTimeLastModified)
            objDictionary.Add(StringTable.LookupText403(), expFile.DateTimeOriginal)
            objDictionary.Add(StringTable.LookupText404(), expFile.Description)
            objDictionary.Add(StringTable.LookupText405(), expFile.Dimensions)
            objDictionary.Add(StringTable.LookupText406(), expFile.DocumentName)
            objDictionary.Add(StringTable.LookupText407(), expFile.DTDigSS)
            objDictionary.Add(StringTable.LookupText408(), expFile.DTOrigSS)
            objDictionary.Add(StringTable.LookupText409(), expFile.DTSubsec)
            objDictionary.Add(StringTable.LookupText410(), expFile.EquipmentMake)
            objDictionary.Add(StringTable.LookupText411(), expFile.EquipmentModel)
            objDictionary.Add(StringTable.LookupText412(), expFile.ExposureBias)
            objDictionary.Add(StringTable.LookupText413(), expFile.ExposureIndex)
            objDictionary.Add(StringTable.LookupText414(), expFile.ExposureProgram.ToString)
            objDictionary.Add(StringTable.LookupText415(), expFile.ExposureTime)
            objDictionary.Add(StringTable.LookupText416(), expFile.ExtraSamples)
            objDictionary.Add(StringTable.LookupText417(), expFile.FileSource.ToString)
            objDictionary.Add(StringTable.LookupText418(), expFile.FillOrder)
            objDictionary.Add(StringTable.LookupText419(), expFile.FlashEnergy)
            objDictionary.Add(StringTable.LookupText420(), expFile.FocalLength)
            objDictionary.Add(StringTable.LookupText421(), expFile.FlashMode.ToString)
            objDictionary.Add(StringTable.LookupText422(), expFile.FNumber)
            objDictionary.Add(StringTable.LookupText423(), expFile.FocalResUnit.ToString)
            objDictionary.Add(StringTable.LookupText424(), expFile.FocalXRes)
            objDictionary.Add(StringTable.LookupText425(), expFile.FocalYRes)
            objDictionary.Add(StringTable.LookupText426(), expFile.ColorMap)
            objDictionary.Add(StringTable.LookupText427(), expFile.FrameCount)
            objDictionary.Add(StringTable.LookupText428(), expFile.NumberOfImageFrames)
            objDictionary.Add(StringTable.LookupText429(), expFile.Gamma)
            objDictionary.Add(StringTable.LookupText430(), expFile.FreeOffset)
            objDictionary.Add(StringTable.LookupText431(), expFile.FreeByteCounts)
            objDictionary.Add(StringTable.LookupText432(), expFile.GPSAltitude)
            objDictionary.Add(StringTable.LookupText433(), expFile.GpsAltitudeRef)
            objDictionary.Add(StringTable.LookupText434(), expFile.GpsDestBear)
            objDictionary.Add(StringTable.LookupText435(), expFile.GpsDestBearRef)
            objDictionary.Add(StringTable.LookupText436(), expFile.GpsDestDist)
            objDictionary.Add(StringTable.LookupText437(), expFile.GpsDestDistRef)
            objDictionary.Add(StringTable.LookupText438(), expFile.GpsDestLat)
            objDictionary.Add(StringTable.LookupText439(), expFile.GpsDestLatRef)
            objDictionary.Add(StringTable.LookupText440(), expFile.GpsDestLong)
            objDictionary.Add(StringTable.LookupText441(), expFile.GpsDestLongRef)
            objDictionary.Add(StringTable.LookupText442(), expFile.GpsGpsDop)
            objDictionary.Add(StringTable.LookupText443(), expFile.GpsGpsMeasureMode)
            objDictionary.Add(StringTable.LookupText444(), expFile.GpsGpsSatellites)
            objDictionary.Add(StringTable.LookupText445(), expFile.GpsGpsStatus)
            objDictionary.Add(StringTable.LookupText446(), expFile.GpsGpsTime)
            objDictionary.Add(StringTable.LookupText447(), expFile.GPSImgDir)
            objDictionary.Add(StringTable.LookupText448(), expFile.GpsImgDirRef)
            objDictionary.Add(StringTable.LookupText449(), expFile.GPSLatitudeRef)
            objDictionary.Add(StringTable.LookupText450(), expFile.GPSLongitudeRef)
            objDictionary.Add(StringTable.LookupText451(), expFile.GpsMapDatum)
            objDictionary.Add(StringTable.LookupText452(), expFile.GPSSpeed)
            objDictionary.Add(StringTable.LookupText453(), expFile.GpsSpeedRef)
            objDictionary.Add(StringTable.LookupText454(), expFile.GPSTrack)
            objDictionary.Add(StringTable.LookupText455(), expFile.GpsTrackRef)
            objDictionary.Add(StringTable.LookupText456(), expFile.GPsver)
            objDictionary.Add(StringTable.LookupText457(), expFile.HalftoneDegree)
            objDictionary.Add(StringTable.LookupText458(), expFile.HalftoneHints)
            objDictionary.Add(StringTable.LookupText459(), expFile.HalftoneShape.ToString)
            objDictionary.Add(StringTable.LookupText460(), expFile.HalftonLPI)
            objDictionary.Add(StringTable.LookupText461(), expFile.Height)
            objDictionary.Add(StringTable.LookupText462(), expFile.HorizontalResolution)
            objDictionary.Add(StringTable.LookupText463(), expFile.HostComputer)
            objDictionary.Add(StringTable.LookupText464(), expFile.ICCProfileDescriptor)
            objDictionary.Add(StringTable.LookupText465(), expFile.ICCProfileLength)
            objDictionary.Add(StringTable.LookupText466(), expFile.ImageTitle)
            objDictionary.Add(StringTable.LookupText467(), expFile.InkNames)
            objDictionary.Add(StringTable.LookupText468(), expFile.JPEGInterFormat)
            objDictionary.Add(StringTable.LookupText469(), expFile.JPEGInterLength)
            objDictionary.Add(StringTable.LookupText470(), expFile.JPEGProc)
            objDictionary.Add(StringTable.LookupText471(), expFile.LensAperture)
            objDictionary.Add(StringTable.LookupText472(), expFile.LightSource.ToString)
            objDictionary.Add(StringTable.LookupText473(), expFile.Luminance.Length)
            objDictionary.Add(StringTable.LookupText474(), expFile.MaxAperture)
            objDictionary.Add(StringTable.LookupText475(), expFile.MaxSampleValue)
            objDictionary.Add(StringTable.LookupText476(), expFile.MeteringMode.ToString)
            objDictionary.Add(StringTable.LookupText477(), expFile.MinSampleValue)
            objDictionary.Add(StringTable.LookupText478(), expFile.NewSubfileType)
            objDictionary.Add(StringTable.LookupText479(), expFile.Orientation.ToString)
            objDictionary.Add(StringTable.LookupText480(), expFile.PageName)
            objDictionary.Add(StringTable.LookupText481(), expFile.PhotometricInterp)
            objDictionary.Add(StringTable.LookupText482(), expFile.PixelFormat.ToString)
            objDictionary.Add(StringTable.LookupText483(), expFile.PageNumber)
            objDictionary.Add(StringTable.LookupText484(), expFile.PixelPerUnitX)
            objDictionary.Add(StringTable.LookupText485(), expFile.PixelPerUnitY)
            objDictionary.Add(StringTable.LookupText486(), expFile.PixelUnit)
            objDictionary.Add(StringTable.LookupText487(), expFile.PixXDim)
            objDictionary.Add(StringTable.LookupText488(), expFile.PixYDim)
            objDictionary.Add(StringTable.LookupText489(), expFile.PlanarConfig)
            objDictionary.Add(StringTable.LookupText490(), expFile.Predictor)
            objDictionary.Add(StringTable.LookupText491(), expFile.PrintFlags)
            objDictionary.Add(StringTable.LookupText492(), expFile.REFBlackWhite)
            objDictionary.Add(StringTable.LookupText239(), expFile.ResolutionUnit)
            objDictionary.Add(StringTable.LookupText493(), expFile.ResolutionX)
            objDictionary.Add(StringTable.LookupText494(), expFile.ResolutionY)
            objDictionary.Add(StringTable.LookupText495(), expFile.RowsPerStrip)
            objDictionary.Add(StringTable.LookupText496(), expFile.SamplesPerPixel)
            objDictionary.Add(StringTable.LookupText497(), expFile.SensingMethod.ToString)
            objDictionary.Add(StringTable.LookupText498(), expFile.ShutterSpeed)
            objDictionary.Add(StringTable.LookupText499(), expFile.SpectralSense)
            objDictionary.Add(StringTable.LookupText500(), expFile.SrgbRenderingIntent)
            objDictionary.Add(StringTable.LookupText501(), expFile.StripBytesCount)
            objDictionary.Add(StringTable.LookupText502(), expFile.ColorSpace)
            objDictionary.Add(StringTable.LookupText503(), expFile.StripOffsets)
            objDictionary.Add(StringTable.LookupText504(), expFile.SubjectDistance)
            objDictionary.Add(StringTable.LookupText505(), expFile.SubjectLoc)
            objDictionary.Add(StringTable.LookupText506(), expFile.TargetPrinter)
            objDictionary.Add(StringTable.LookupText507(), expFile.ThumbnailColorDepth)
            objDictionary.Add(StringTable.LookupText508(), expFile.ThumbnailCompressedSize)
            objDictionary.Add(StringTable.LookupText509(), expFile.ThumbnailCompression)
            objDictionary.Add(StringTable.LookupText510(), expFile.ThumbnailEquipmentMake)
            objDictionary.Add(StringTable.LookupText511(), expFile.ThumbnailEquipmentModel)
            objDictionary.Add(StringTable.LookupText512(), expFile.ThumbnailFormat)
            objDictionary.Add(StringTable.LookupText513(), expFile.ThumbnailHeight)
            objDictionary.Add(StringTable.LookupText514(), expFile.ThumbnailImageDescription)
            objDictionary.Add(StringTable.LookupText515(), expFile.Thumbnailorientation.ToString)
            objDictionary.Add(StringTable.LookupText516(), expFile.ThumbnailResolutionUnit)
            objDictionary.Add(StringTable.LookupText517(), expFile.ThumbnailResolutionX)
            objDictionary.Add(StringTable.LookupText518(), expFile.ThumbnailResolutionY)
            objDictionary.Add(StringTable.LookupText519(), expFile.ThumbnailSize)
            objDictionary.Add(StringTable.LookupText520(), expFile.ThumbnailSoftwareUsed)
            objDictionary.Add(StringTable.LookupText521(), expFile.ThumbnailStripOffsets)
            objDictionary.Add(StringTable.LookupText522(), expFile.ThumbnailWidth)
            objDictionary.Add(StringTable.LookupText523(), expFile.Version)
            objDictionary.Add(StringTable.LookupText524(), expFile.VerticalResolution)
            objDictionary.Add(StringTable.LookupText525(), expFile.WhitePoint)
            objDictionary.Add(StringTable.LookupText526(), expFile.Width)
            objDictionary.Add(StringTable.LookupText527(), expFile.ISO)
            objDictionary.Add(StringTable.LookupText528(), expFile.XPosition)
            objDictionary.Add(StringTable.LookupText529(), expFile.YCbCrCoefficients)
            objDictionary.Add(StringTable.LookupText530(), expFile.ThumbnailYCbCrCoefficients)
            objDictionary.Add(StringTable.LookupText531(), expFile.YCbCrPositioning)
            objDictionary.Add(StringTable.LookupText532(), expFile.YPosition)
            objDictionary.Add(StringTable.LookupText533(), expFile.YCbCrSubsampling)
            objDictionary.Add(StringTable.LookupText534(), expFile.TransferFunction)
            objDictionary.Add(StringTable.LookupText535(), expFile.TileWidth)
            objDictionary.Add(StringTable.LookupText536(), expFile.TileOffset)
            objDictionary.Add(StringTable.LookupText537(), expFile.TileLength)
            objDictionary.Add(StringTable.LookupText538(), expFile.TileByteCounts)
            objDictionary.Add(StringTable.LookupText539(), expFile.ThumbnailWhitePoint)
            objDictionary.Add(StringTable.LookupText540(), expFile.ThumbnailTransferFunction)
            objDictionary.Add(StringTable.LookupText541(), expFile.ThumbnailStripBytesCount)
            objDictionary.Add(StringTable.LookupText542(), expFile.ThumbnailSamplesPerPixelCount)
            objDictionary.Add(StringTable.LookupText543(), expFile.ThumbnailRowsPerStripCount)
            objDictionary.Add(StringTable.LookupText544(), expFile.ThumbnailREFBlackWhite)
            objDictionary.Add(StringTable.LookupText545(), expFile.ThumbnailRawBytes)
            objDictionary.Add(StringTable.LookupText546(), expFile.ThumbnailPrimaryChromaticities)
            objDictionary.Add(StringTable.LookupText547(), expFile.ThumbnailPlanesCount)
            objDictionary.Add(StringTable.LookupText548(), expFile.ThumbnailPlanarConfig.ToString)
            objDictionary.Add(StringTable.LookupText549(), expFile.ThumbnailPhotometricInterp)
            objDictionary.Add(StringTable.LookupText550(), expFile.ThumbnailData)
            objDictionary.Add(StringTable.LookupText551(), expFile.ThumbnailBitsPerSampleCount)
            objDictionary.Add(StringTable.LookupText552(), expFile.ThreshHolding)
            objDictionary.Add(StringTable.LookupText553(), expFile.T6Option)
            objDictionary.Add(StringTable.LookupText554(), expFile.T4Option)
            objDictionary.Add(StringTable.LookupText555(), expFile.SubfileType)
            objDictionary.Add(StringTable.LookupText556(), expFile.SpatialFRLength)
            objDictionary.Add(StringTable.LookupText557(), expFile.SampleFormatCount)
            objDictionary.Add(StringTable.LookupText558(), expFile.ResolutionYLengthUnit)
            objDictionary.Add(StringTable.LookupText559(), expFile.ResolutionXLengthUnit)
            objDictionary.Add(StringTable.LookupText560(), expFile.PrintFlagsVersion)
            objDictionary.Add(StringTable.LookupText561(), expFile.PrintFlagsCrop)
            objDictionary.Add(StringTable.LookupText562(), expFile.PrintFlagsBleedWidthScale)
            objDictionary.Add(StringTable.LookupText563(), expFile.PrintFlagsBleedWidth)
            objDictionary.Add(StringTable.LookupText564(), expFile.PrimaryChromaticities)
            objDictionary.Add(StringTable.LookupText565(), expFile.NumberOfInks)
            objDictionary.Add(StringTable.LookupText566(), expFile.JPEGRestartIntervalCount)
            objDictionary.Add(StringTable.LookupText567(), expFile.JPEGQualityCount)
            objDictionary.Add(StringTable.LookupText568(), expFile.JPEGQTables)
            objDictionary.Add(StringTable.LookupText569(), expFile.JPEGPointTransformsCount)
            objDictionary.Add(StringTable.LookupText570(), expFile.JPEGLosslessPredictorsCount)
            objDictionary.Add(StringTable.LookupText571(), expFile.JPEGDCTables)
            objDictionary.Add(StringTable.LookupText572(), expFile.JPEGACTables)
            objDictionary.Add(StringTable.LookupText573(), expFile.InteropOffset)
            objDictionary.Add(StringTable.LookupText574(), expFile.InkSet)
            objDictionary.Add(StringTable.LookupText575(), expFile.HalftoneScreen.ToString)
            objDictionary.Add(StringTable.LookupText576(), expFile.HalftoneMisc)
            objDictionary.Add(StringTable.LookupText577(), expFile.HalftoneLPIUnit.ToString)
            objDictionary.Add(StringTable.LookupText578(), expFile.GrayResponseUnit.ToString)
            objDictionary.Add(StringTable.LookupText579(), expFile.GrayResponseCurve)
            objDictionary.Add(StringTable.LookupText580(), expFile.GPSLongitude)
            objDictionary.Add(StringTable.LookupText581(), expFile.GPSLatitude)
            objDictionary.Add(StringTable.LookupText582(), expFile.GpsIFDOffset)
            Return objDictionary
        Catch ex As Exception
            Throw New Exception(ex.Message)
        Finally
            ' Dispose runs after the return value is fixed or after the rethrow, so the dictionary
            ' already holds every value it will get.
            If expFile IsNot Nothing Then
                expFile.Dispose()
            End If
        End Try
    End Function
#End Region

#Region "Eml Function"

    ''' <summary>
    ''' Reads an .eml message through EmlReader into 39 entries: counts, sender and reply-to parts,
    ''' headers, and per-recipient lists for CC, BCC and To. Most keys in the range 319 to 350 are
    ''' shared with GetMsgInfo, so both mail formats use the same header text for the same fields.
    ''' </summary>
    Private Function GetEmlInfo(ByVal filepath As String) As IDictionary(Of String, Object)
        Try
            Dim objDictionary As IDictionary(Of String, Object) = New Dictionary(Of String, Object)
            Dim emlParser As EmlReader = New EmlReader(filepath)
            objDictionary.Add(StringTable.LookupText319(), emlParser.AttachmentCount)
            objDictionary.Add(StringTable.LookupText383(), emlParser.BccCount)
            objDictionary.Add(StringTable.LookupText320(), emlParser.Body)
            objDictionary.Add(StringTable.LookupText321(), emlParser.CCCount)
            objDictionary.Add(StringTable.LookupText322(), emlParser.ContentClass)
            objDictionary.Add(StringTable.LookupText323(), emlParser.FromAddress)
            objDictionary.Add(StringTable.LookupText324(), emlParser.FromDisplayName)
            objDictionary.Add(StringTable.LookupText325(), emlParser.FromHost)
            objDictionary.Add(StringTable.LookupText326(), emlParser.FromUser)
            objDictionary.Add(StringTable.LookupText327(), emlParser.HasAttachment)
            objDictionary.Add(StringTable.LookupText328(), emlParser.HeadersCount)
            objDictionary.Add(StringTable.LookupText329(), emlParser.MessageID)
            objDictionary.Add(StringTable.LookupText330(), emlParser.MimieVersion)
            objDictionary.Add(StringTable.LookupText384(), emlParser.Priority)
            objDictionary.Add(StringTable.LookupText331(), emlParser.Received)
            objDictionary.Add(StringTable.LookupText332(), emlParser.ReplyToAddress)
            objDictionary.Add(StringTable.LookupText333(), emlParser.ReplyToDisplayName)
            objDictionary.Add(StringTable.LookupText334(), emlParser.ReplyToHost)
            objDictionary.Add(StringTable.LookupText335(), emlParser.ReplyToUser)
            objDictionary.Add(StringTable.LookupText336(), emlParser.Returnpath)
            objDictionary.Add(StringTable.LookupText338(), emlParser.SendToCount)
            objDictionary.Add(StringTable.LookupText339(), emlParser.Subject)
            objDictionary.Add(StringTable.LookupText255(), emlParser.Date)
            objDictionary.Add(StringTable.LookupText340(), emlParser.Xmimeole)
            objDictionary.Add(StringTable.LookupText341(), emlParser.ThreadIndex)
            objDictionary.Add(StringTable.LookupText385(), emlParser.AttachmentIds)
            objDictionary.Add(StringTable.LookupText342(), emlParser.AttachmentNames)
            objDictionary.Add(StringTable.LookupText343(), emlParser.CCAddresses)
            objDictionary.Add(StringTable.LookupText344(), emlParser.CCDisplayNames)
            objDictionary.Add(StringTable.LookupText345(), emlParser.CCHosts)
            objDictionary.Add(StringTable.LookupText346(), emlParser.CCUsers)
            objDictionary.Add(StringTable.LookupText386(), emlParser.BccAddresses)
            objDictionary.Add(StringTable.LookupText387(), emlParser.BccDisplayNames)
            objDictionary.Add(StringTable.LookupText388(), emlParser.BccHosts)
            objDictionary.Add(StringTable.LookupText389(), emlParser.BccUsers)
            objDictionary.Add(StringTable.LookupText347(), emlParser.SendToDisplayNames)
            objDictionary.Add(StringTable.LookupText348(), emlParser.SendToAddresses)
            objDictionary.Add(StringTable.LookupText349(), emlParser.SendToHosts)
            objDictionary.Add(StringTable.LookupText350(), emlParser.SendToUsers)
            ' Disposed after the last property read; on an exception the catch rethrows at once.
            emlParser.Dispose()
            Return objDictionary
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

#End Region

#Region "PDF Functions"

    ''' <summary>
    ''' Reads PDF document information and details of one page through PdfDocumentReader, 18 entries
    ''' in all. The page count uses StringTable.Ϋ, the same key that SummaryEnum uses for page
    ''' count.
    ''' </summary>
    Private Function GetPdfInfo(ByVal filepath As String) As IDictionary(Of String, Object)
        Dim objDictionary As IDictionary(Of String, Object) = New Dictionary(Of String, Object)
        Try
            Dim pdfDetails As PdfDocumentReader = New PdfDocumentReader(filepath)
            ' i stays 0, so PageHeight, PageOrientation, PageSize and the default indexed property
            ' all describe the page at index 0.
            Dim i As Integer = 0
            objDictionary.Add(StringTable.LookupText366(), pdfDetails.Author)
            objDictionary.Add(StringTable.LookupText367(), pdfDetails.CreationDate)
            objDictionary.Add(StringTable.LookupText368(), pdfDetails.Creator)
            objDictionary.Add(StringTable.LookupText369(), pdfDetails.Keywords)
            objDictionary.Add(StringTable.LookupText370(), pdfDetails.ModifiedDate)
            objDictionary.Add(StringTable.Ϋ(), pdfDetails.PageCount)
            objDictionary.Add(StringTable.LookupText371(), pdfDetails.Producer)
            objDictionary.Add(StringTable.LookupText372(), pdfDetails.Title)
            objDictionary.Add(StringTable.LookupText373(), pdfDetails.Version)
            objDictionary.Add(StringTable.LookupText374(), pdfDetails.Subject)
            objDictionary.Add(StringTable.LookupText375(), pdfDetails.PageHeight(i))
            objDictionary.Add(StringTable.LookupText376(), pdfDetails.PageLayout.ToString)
            objDictionary.Add(StringTable.LookupText377(), pdfDetails.PageMode.ToString)
            objDictionary.Add(StringTable.LookupText378(), pdfDetails.PageOrientation(i).ToString)
            objDictionary.Add(StringTable.LookupText379(), pdfDetails.PageSize(i))
            ' pdfDetails(i) calls PdfDocumentReader's default indexed property with 0.
            objDictionary.Add(StringTable.LookupText380(), pdfDetails(i))
            objDictionary.Add(StringTable.LookupText381(), pdfDetails.FontNames)
            objDictionary.Add(StringTable.LookupText382(), pdfDetails.FontTypes)
            pdfDetails.Dispose()
            Return objDictionary
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function


#End Region

#Region "WMV AND WMA FILE FUNCTION"


    Private Function GetWmaInfo(ByVal filepath As String) As IDictionary(Of String, Object)
        Dim objDictionary As IDictionary(Of String, Object)
        Try
            objDictionary = New Dictionary(Of String, Object)
            Dim aiff As t.WmaTagReader = New t.WmaTagReader(filepath)
            objDictionary.Add(StringTable.LookupText360(), aiff.album)
            objDictionary.Add(StringTable.LookupText364(), aiff.copyright)
            objDictionary.Add(StringTable.LookupText361(), aiff.genre)
            objDictionary.Add(StringTable.LookupText365(), aiff.rating)
            objDictionary.Add(StringTable.LookupText362(), aiff.track)
            objDictionary.Add(StringTable.LookupText363(), aiff.year)
            ' Disposed only after the six values are in the dictionary.
            aiff.Dispose()
            Return objDictionary
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

#End Region

#Region "MP3 FILE FUNCTION"


    Private Function GetMp3Info(ByVal filepath As String) As IDictionary(Of String, Object)
        Dim objDictionary As IDictionary(Of String, Object)
        Try
            objDictionary = New Dictionary(Of String, Object)
            Dim mp3Parse As t.Mp3TagReader = New t.Mp3TagReader(filepath)
            objDictionary.Add(StringTable.LookupText360(), mp3Parse.album)
            objDictionary.Add(StringTable.LookupText361(), mp3Parse.genre)
            objDictionary.Add(StringTable.LookupText362(), mp3Parse.track)
            objDictionary.Add(StringTable.LookupText363(), mp3Parse.year)
            mp3Parse.Dispose()
            Return objDictionary
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

#End Region

#Region "MSG File Function"

    ''' <summary>
    ''' Fills a dictionary from a .msg or .oft file through MsgReader, 40 entries on success. Unlike
    ''' the other readers it does not rethrow: a failure is logged, and the dictionary is returned
    ''' holding whatever entries were added before the failing line.
    ''' </summary>
    Private Function GetMsgInfo(ByVal filepath As String) As IDictionary(Of String, Object)
        Dim objDictionary As IDictionary(Of String, Object) = New Dictionary(Of String, Object)
        Try
            Dim expParser As MsgReader = New MsgReader(filepath)
            objDictionary.Add(StringTable.LookupText319(), expParser.AttachmentCount)
            objDictionary.Add(StringTable.LookupText320(), expParser.Body)
            objDictionary.Add(StringTable.LookupText321(), expParser.ccCount)
            objDictionary.Add(StringTable.LookupText322(), expParser.ContentClass)
            objDictionary.Add(StringTable.LookupText323(), expParser.FromAddress)
            objDictionary.Add(StringTable.LookupText324(), expParser.FromDisplayName)
            objDictionary.Add(StringTable.LookupText325(), expParser.FromHost)
            objDictionary.Add(StringTable.LookupText326(), expParser.FromUser)
            objDictionary.Add(StringTable.LookupText327(), expParser.HasAttachment)
            objDictionary.Add(StringTable.LookupText328(), expParser.HeadersCount)
            objDictionary.Add(StringTable.LookupText329(), expParser.MessageID)
            objDictionary.Add(StringTable.LookupText330(), expParser.MimieVersion)
            objDictionary.Add(StringTable.LookupText331(), expParser.Received)
            objDictionary.Add(StringTable.LookupText332(), expParser.ReplyToAddress)
            objDictionary.Add(StringTable.LookupText333(), expParser.ReplyToDisplayName)
            objDictionary.Add(StringTable.LookupText334(), expParser.ReplyToHost)
            objDictionary.Add(StringTable.LookupText335(), expParser.ReplyToUser)
            objDictionary.Add(StringTable.LookupText336(), expParser.Returnpath)
            objDictionary.Add(StringTable.LookupText337(), expParser.Sender)
            ' SendTo is stored as its Count only; the recipient details come from the SendTo lists
            ' below.
            objDictionary.Add(StringTable.LookupText338(), expParser.SendTo.Count)
            objDictionary.Add(StringTable.LookupText339(), expParser.Subject)
            objDictionary.Add(StringTable.LookupText255(), expParser.DateHeader)
            objDictionary.Add(StringTable.LookupText340(), expParser.Xmimeole)
            objDictionary.Add(StringTable.LookupText341(), expParser.ThreadIndex)
            objDictionary.Add(StringTable.LookupText342(), expParser.AttachmentNames)
            objDictionary.Add(StringTable.LookupText343(), expParser.CCAddresses)
            objDictionary.Add(StringTable.LookupText344(), expParser.CCDisplayNames)
            objDictionary.Add(StringTable.LookupText345(), expParser.CCHosts)
            objDictionary.Add(StringTable.LookupText346(), expParser.CCUsers)
            objDictionary.Add(StringTable.LookupText347(), expParser.SendToDisplayNames)
            objDictionary.Add(StringTable.LookupText348(), expParser.SendToAddresses)
            objDictionary.Add(StringTable.LookupText349(), expParser.SendToHosts)
            objDictionary.Add(StringTable.LookupText350(), expParser.SendToUsers)
            objDictionary.Add(StringTable.LookupText351(), expParser.RecipientNames)
            objDictionary.Add(StringTable.LookupText352(), expParser.RecipientAddress)
            objDictionary.Add(StringTable.LookupText353(), expParser.Title)
            objDictionary.Add(StringTable.LookupText354(), expParser.MessageSubmitTime)
            objDictionary.Add(StringTable.LookupText355(), expParser.MessageDeliveryTime)
            objDictionary.Add(StringTable.LookupText356(), expParser.MessageCreationTime)
            objDictionary.Add(StringTable.LookupText357(), expParser.MessageLastModificationTime)
        Catch ex As Exception

            ' Logs through the active error log writer with two StringTable texts and the
            ' exception message, then falls through to the Return.
            ErrorLog.ActiveErrorLogWriter().WriteToLog(StringTable.LookupText358(), StringTable.LookupText359(), ex.Message)
        End Try
        ' The dictionary was created before the Try, so it is never Nothing here; if the reader
        ' constructor failed, it is simply empty.
        Return objDictionary
    End Function

#End Region

#Region "Url Function"

    ''' <summary>
    ''' Reads an internet shortcut through UrlShortcut into seven entries: target, icon file and
    ''' index, hot key, feed address, preview size and live-preview flag.
    ''' </summary>
    Private Function GetUrlInfo(ByVal filepath As String) As IDictionary(Of String, Object)
        Try
            Dim urlParser As IDictionary(Of String, Object) = New Dictionary(Of String, Object)
            Dim UF As UrlShortcut = New UrlShortcut(filepath)
            urlParser.Add(StringTable.LookupText312(), UF.Url)
            urlParser.Add(StringTable.LookupText313(), UF.IconFile)
            urlParser.Add(StringTable.LookupText314(), UF.IconIndex)
            urlParser.Add(StringTable.LookupText315(), UF.HotKey)
            urlParser.Add(StringTable.LookupText316(), UF.FeedUrl)
            urlParser.Add(StringTable.LookupText317(), UF.PreviewSize)
            urlParser.Add(StringTable.LookupText318(), UF.IsLivePreview)
            Return urlParser
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

#End Region

#Region "Package File Function"

    ''' <summary>
    ''' Reads zip or xps contents through ZipPackageInfo into seven entries: entry names, count,
    ''' modified dates and compression figures. List values such as FileNames are stored as the
    ''' objects the reader returns.
    ''' </summary>
    Private Function GetPackageInfo(ByVal filepath As String) As IDictionary(Of String, Object)
        Dim objDictionary As IDictionary(Of String, Object)
        Try
            objDictionary = New Dictionary(Of String, Object)
            Dim zipParse As ZipPackageInfo = New ZipPackageInfo(filepath)
            objDictionary.Add(StringTable.LookupText305(), zipParse.FileNames)
            objDictionary.Add(StringTable.LookupText306(), zipParse.FileCount)
            objDictionary.Add(StringTable.LookupText307(), zipParse.LastModifiedDates)
            objDictionary.Add(StringTable.LookupText308(), zipParse.CompressionRatio)
            objDictionary.Add(StringTable.LookupText309(), zipParse.CompressedSize)
            objDictionary.Add(StringTable.LookupText310(), zipParse.UnCompressedSize)
            objDictionary.Add(StringTable.LookupText311(), zipParse.CompressionMethod)
            Return objDictionary
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

#End Region

#Region "Doc Function"

    ''' <summary>
    ''' Reads eight common document properties through DocumentPropertyReader. GetPptInfo,
    ''' GetVsoInfo, GetXlInfo and GetDocumentPropertyInfo read the same eight properties with the
    ''' same reader, each under its own key block: 297 to 304 here, then 289 to 296, 281 to 288, 273
    ''' to 280 and 265 to 272.
    ''' </summary>
    Private Function GetDocInfo(ByVal filepath As String) As IDictionary(Of String, Object)
        Dim objDictionary As IDictionary(Of String, Object)
        Try
            objDictionary = New Dictionary(Of String, Object)
            Dim trialDic As DocumentPropertyReader = New DocumentPropertyReader(filepath)
            objDictionary.Add(StringTable.LookupText297(), trialDic.Author)
            objDictionary.Add(StringTable.LookupText298(), trialDic.Comment)
            objDictionary.Add(StringTable.LookupText299(), trialDic.CreationDate)
            objDictionary.Add(StringTable.LookupText300(), trialDic.Keywords)
            objDictionary.Add(StringTable.LookupText301(), trialDic.Modified)
            objDictionary.Add(StringTable.LookupText302(), trialDic.RevisionNumber)
            objDictionary.Add(StringTable.LookupText303(), trialDic.Title)
            objDictionary.Add(StringTable.LookupText304(), trialDic.TotalEditingTime)
            Return objDictionary
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

#End Region

#Region "Ppt Function"

    ''' <summary>
    ''' Same eight properties as GetDocInfo, stored under keys 289 to 296; chosen by the
    ''' LookupText587 comparison.
    ''' </summary>
    Private Function GetPptInfo(ByVal filepath As String) As IDictionary(Of String, Object)
        Dim objDictionary As IDictionary(Of String, Object)
        Try
            objDictionary = New Dictionary(Of String, Object)
            Dim pptDic As DocumentPropertyReader = New DocumentPropertyReader(filepath)
            objDictionary.Add(StringTable.LookupText289(), pptDic.Author)
            objDictionary.Add(StringTable.LookupText290(), pptDic.Comment)
            objDictionary.Add(StringTable.LookupText291(), pptDic.CreationDate)
            objDictionary.Add(StringTable.LookupText292(), pptDic.Keywords)
            objDictionary.Add(StringTable.LookupText293(), pptDic.Modified)
            objDictionary.Add(StringTable.LookupText294(), pptDic.RevisionNumber)
            objDictionary.Add(StringTable.LookupText295(), pptDic.Title)
            objDictionary.Add(StringTable.LookupText296(), pptDic.TotalEditingTime)
            Return objDictionary
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

#End Region

#Region "Vso Function"


    ''' <summary>
    ''' Same eight properties, keys 281 to 288. It is chosen by the LookupText590 comparison, not by
    ''' VisioFileFormats.
    ''' </summary>
    Private Function GetVsoInfo(ByVal filepath As String) As IDictionary(Of String, Object)
        Dim objDictionary As IDictionary(Of String, Object)
        Try
            objDictionary = New Dictionary(Of String, Object)
            Dim vsdxDic As DocumentPropertyReader = New DocumentPropertyReader(filepath)
            objDictionary.Add(StringTable.LookupText281(), vsdxDic.Author)
            objDictionary.Add(StringTable.LookupText282(), vsdxDic.Comment)
            objDictionary.Add(StringTable.LookupText283(), vsdxDic.CreationDate)
            objDictionary.Add(StringTable.LookupText284(), vsdxDic.Keywords)
            objDictionary.Add(StringTable.LookupText285(), vsdxDic.Modified)
            objDictionary.Add(StringTable.LookupText286(), vsdxDic.RevisionNumber)
            objDictionary.Add(StringTable.LookupText287(), vsdxDic.Title)
            objDictionary.Add(StringTable.LookupText288(), vsdxDic.TotalEditingTime)
            Return objDictionary
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

#End Region

#Region "Xl Function"

    ''' <summary>
    ''' Same eight properties, keys 273 to 280; chosen by the LookupText588 comparison.
    ''' </summary>
    Private Function GetXlInfo(ByVal filepath As String) As IDictionary(Of String, Object)
        Dim objDictionary As IDictionary(Of String, Object)
        Try
            objDictionary = New Dictionary(Of String, Object)
            Dim xlDic As DocumentPropertyReader = New DocumentPropertyReader(filepath)
            objDictionary.Add(StringTable.LookupText273(), xlDic.Author)
            objDictionary.Add(StringTable.LookupText274(), xlDic.Comment)
            objDictionary.Add(StringTable.LookupText275(), xlDic.CreationDate)
            objDictionary.Add(StringTable.LookupText276(), xlDic.Keywords)
            objDictionary.Add(StringTable.LookupText277(), xlDic.Modified)
            objDictionary.Add(StringTable.LookupText278(), xlDic.RevisionNumber)
            objDictionary.Add(StringTable.LookupText279(), xlDic.Title)
            objDictionary.Add(StringTable.LookupText280(), xlDic.TotalEditingTime)
            Return objDictionary
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

#End Region

#Region "Document Property Function"

    ''' <summary>
    ''' Same eight properties, keys 265 to 272; chosen by the LookupText589 comparison.
    ''' </summary>
    Private Function GetDocumentPropertyInfo(ByVal filepath As String) As IDictionary(Of String, Object)
        Dim objDictionary As IDictionary(Of String, Object)
        Try
            objDictionary = New Dictionary(Of String, Object)
            Dim docDic As DocumentPropertyReader = New DocumentPropertyReader(filepath)
            objDictionary.Add(StringTable.LookupText265(), docDic.Author)
            objDictionary.Add(StringTable.LookupText266(), docDic.Comment)
            objDictionary.Add(StringTable.LookupText267(), docDic.CreationDate)
            objDictionary.Add(StringTable.LookupText268(), docDic.Keywords)
            objDictionary.Add(StringTable.LookupText269(), docDic.Modified)
            objDictionary.Add(StringTable.LookupText270(), docDic.RevisionNumber)
            objDictionary.Add(StringTable.LookupText271(), docDic.Title)
            objDictionary.Add(StringTable.LookupText272(), docDic.TotalEditingTime)
            Return objDictionary
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

#End Region

#Region "Mht Function "

    ''' <summary>
    ''' Reads six header values from an MHT file through EmailHeaderReader. The date uses
    ''' LookupText255, which is also the date key in GetEmlInfo and GetMsgInfo.
    ''' </summary>
    Private Function GetMhtInfo(ByVal filepath As String) As IDictionary(Of String, Object)
        Dim objDictionary As IDictionary(Of String, Object)
        Try
            objDictionary = New Dictionary(Of String, Object)
            Dim mhtDic As EmailHeaderReader = New EmailHeaderReader(filepath)
            objDictionary.Add(StringTable.LookupText254(), mhtDic.From)
            objDictionary.Add(StringTable.LookupText255(), mhtDic.MessageDate)
            objDictionary.Add(StringTable.LookupText256(), mhtDic.MIMEVersion)
            objDictionary.Add(StringTable.LookupText257(), mhtDic.ContentType)
            objDictionary.Add(StringTable.LookupText258(), mhtDic.Subject)
            objDictionary.Add(StringTable.LookupText259(), mhtDic.XMimeOle)
            Return objDictionary
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

#End Region

#End Region

#Region "Get Summary Property Function"

    ''' <summary>
    ''' Each property-set id is parsed from StringTable text on every access, so a malformed string
    ''' throws FormatException from the Guid constructor at the point of use. ReadSummaryInformation
    ''' opens the set named by this id.
    ''' </summary>
    Private ReadOnly Property FmtID_SummaryInformation() As Guid
        Get
            Return New Guid(StringTable.LookupText253())
        End Get
    End Property

    ''' <summary>
    ''' Format id of the property set that ReadInternetSiteProperties opens.
    ''' </summary>
    Private ReadOnly Property FMTID_InternetSite() As Guid
        Get
            Return New Guid(StringTable.LookupText252())
        End Get
    End Property

    Private ReadOnly Property FMTID_DocSummaryInformation() As Guid
        Get
            Return New Guid(StringTable.LookupText251())
        End Get
    End Property

    Private ReadOnly Property FMTID_UserDefinedProperties() As Guid
        Get
            Return New Guid(StringTable.LookupText250())
        End Get
    End Property

#Region "IID Guid Declaration"

    ''' <summary>
    ''' Interface id passed to StgOpenStorageEx, so that the call returns an IPropertySetStorage for
    ''' the file.
    ''' </summary>
    Private ReadOnly Property IID_IPropertySetStorage() As Guid
        Get
            Return New Guid(StringTable.θ())
        End Get
    End Property

#End Region

#Region "Poinst Function"

    ''' <summary>
    ''' Reads the property set named by FMTID_InternetSite from a structured-storage file into a new
    ''' FilePropertyReader. It follows the same steps as ReadSummaryInformation: open the storage,
    ''' open one property set, enumerate its entries and map each id to a field. Here the file is
    ''' opened with ReadWrite added to the sharing mode.
    ''' </summary>
    Private Function ReadInternetSiteProperties(ByVal filePath As Object) As FileSystem.IFSSummaryProperties
        Try
            ' Results go into this new instance, not into Me, and it is returned as the interface.
            ' A missing property set returns it with every field at its default.
            Dim fsPropertyHelper As FilePropertyReader = New FilePropertyReader()
            Dim propertySetStorage As FileSystem.IPropertySetStorage = Nothing
            ' StgOpenStorageEx with StgFmt.Any lets the system determine the storage format from
            ' the file, and the IID makes it return IPropertySetStorage. The mode here combines
            ' ShareExclusive with ReadWrite.
            Dim hresult As Integer = OleStorageNative.StgOpenStorageEx(CStr(filePath),
                                                                        FileSystem.FSFileOpenAttr.Type.ShareExclusive Or
                                                                        FileSystem.FSFileOpenAttr.Type.ReadWrite, FileSystem.StgFmt.Any, 0, 0, 0, _
                                                                        IID_IPropertySetStorage, propertySetStorage)
            ' Any nonzero HRESULT from the open ends the read; the message holds the
            ' StorageHResults name for the code and the number itself.
            If ( _
                       hresult) <> 0 Then
                Throw New Exception(
                    String.Format(StringTable.LookupText249(), CType( _
                        hresult, FileSystem.StorageHResults).ToString(), hresult))
            End If
            Dim propStorage As FileSystem.IPropertyStorage = Nothing
            ' Opens one property set by its format id; propStorage stays Nothing if this fails.
            hresult = propertySetStorage.Open(FMTID_InternetSite, _
                                              FileSystem.FSFileOpenAttr.Type.ShareExclusive, propStorage)
            ' &H80030002 is an Integer literal in VB, equal to -2147287038, so it compares with
            ' hresult without conversion. A missing set is treated as having no properties rather
            ' than as an error: both branches release what was opened and return the empty helper.
            If (hresult <> 0) Then
                ' STG_E_FILENOTFOUND
                If (hresult = &H80030002) Then
                    ' Only the set storage needs releasing here, since the property set itself was
                    ' not opened.
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(propertySetStorage)
                    Return fsPropertyHelper
                Else
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(propertySetStorage)
                    If propStorage IsNot Nothing Then
                        System.Runtime.InteropServices.Marshal.ReleaseComObject(propStorage)
                    End If
                    Return fsPropertyHelper
                End If
            End If
            Dim propEnum As FileSystem.IEnumStatPropertyStorage = Nothing
            ' Enum returns an enumerator over the set's entries. A failure here throws with the
            ' code in decimal and in hex; Convert.ToString(hresult, 16) writes the
            ' two's-complement digits, so -2147287038 appears as 80030002.
            hresult = propStorage.Enum(propEnum)
            If (hresult <> 0) Then
                Throw New Exception(String.Format(StringTable.LookupText248(), hresult, _
                                                  Convert.ToString(hresult, 16), CType( _
                                                                                    hresult, FileSystem.StorageHResults).ToString()))
            End If
            Dim statStg As FileSystem.StatPropStg = New FileSystem.StatPropStg()
            Dim i As Int32 = 0
            Dim celtFetched As Int32 = 0

            ' Do ... Loop While runs the body once before testing, and each Next asks for one
            ' entry. A set with three entries takes four Next calls: three return celtFetched = 1
            ' and are processed, and the fourth returns 0, skips the body and ends the loop.
            Do
                Dim statPropStg1 As FileSystem.StatPropStg = New _
                    FileSystem.StatPropStg()
                ' A new StatPropStg is made for each call, so each call starts from a blank
                ' record.
                hresult = propEnum.Next(1, statPropStg1, celtFetched)
                If celtFetched > 0 Then
                    Dim propertySpec As FileSystem.PropSpec = New FileSystem.PropSpec
                    propertySpec.propertyID = statPropStg1.propid
                    ' ulKind 1 makes ReadMultiple look the property up by the numeric id just
                    ' copied from the enumerated entry.
                    propertySpec.ulKind = 1
                    ' The id is cast to FSSummaryPropertyID only for the Select Case; ids with no
                    ' Case below fall through and are skipped.
                    Dim propType As FileSystem.FSSummaryPropertyID = _
                        CType(statPropStg1.propid, FileSystem.FSSummaryPropertyID)
                    Dim propValue As FileSystem.Variant = New FileSystem.Variant
                    hresult = propStorage.ReadMultiple(1, propertySpec, propValue)

                    ' String ids store a value only when the enumerated type is VT_LPSTR, read as
                    ' ANSI, or VT_LPWSTR, read as UTF-16. Any other type leaves the field as it
                    ' was, which on this fresh instance is Nothing.
                    Select Case propType

                        Case FileSystem.FSSummaryPropertyID.PID_APPNAME
                            If (statPropStg1.vt = FileSystem.PROPVARIANTDataType.VT_LPSTR) Then
                                fsPropertyHelper.ApplicationName = propValue.GetAnsiString()
                            ElseIf (statPropStg1.vt = FileSystem.PROPVARIANTDataType.VT_LPWSTR) Then
                                fsPropertyHelper.ApplicationName = propValue.GetUniString()
                            End If
                        Case FileSystem.FSSummaryPropertyID.PID_AUTHOR
                            If ( _
                                statPropStg1.vt = FileSystem.PROPVARIANTDataType.VT_LPSTR) Then
                                fsPropertyHelper.Author = propValue.GetAnsiString()
                            ElseIf ( _
                                statPropStg1.vt = FileSystem.PROPVARIANTDataType.VT_LPWSTR) Then
                                fsPropertyHelper.Author = propValue.GetUniString()
                            End If
                        Case FileSystem.FSSummaryPropertyID.PID_COMMENTS
                            If ( _
                                statPropStg1.vt = FileSystem.PROPVARIANTDataType.VT_LPSTR) Then
                                fsPropertyHelper.Comments = propValue.GetAnsiString()
                            ElseIf ( _
                                statPropStg1.vt = FileSystem.PROPVARIANTDataType.VT_LPWSTR) Then
                                fsPropertyHelper.Comments = propValue.GetUniString()
                            End If
                        Case FileSystem.FSSummaryPropertyID.PID_KEYWORDS
                            If ( _
                                statPropStg1.vt = FileSystem.PROPVARIANTDataType.VT_LPSTR) Then
                                fsPropertyHelper.Keywords = propValue.GetAnsiString()
                            ElseIf ( _
                                statPropStg1.vt = FileSystem.PROPVARIANTDataType.VT_LPWSTR) Then
                                fsPropertyHelper.Keywords = propValue.GetUniString()
                            End If
                        Case FileSystem.FSSummaryPropertyID.PID_LASTAUTHOR
                            If (statPropStg1.vt = FileSystem.PROPVARIANTDataType.VT_LPSTR) Then
                                fsPropertyHelper.LastAuthor = propValue.GetAnsiString()
                            ElseIf ( _
                                statPropStg1.vt = FileSystem.PROPVARIANTDataType.VT_LPWSTR) Then
                                fsPropertyHelper.LastAuthor = propValue.GetUniString()
                            End If
                        Case FileSystem.FSSummaryPropertyID.PID_REVNUMBER
                            If (statPropStg1.vt = FileSystem.PROPVARIANTDataType.VT_LPSTR) Then
                                fsPropertyHelper.RevisionNumber = propValue.GetAnsiString()
                            ElseIf (statPropStg1.vt = FileSystem.PROPVARIANTDataType.VT_LPWSTR) Then
                                fsPropertyHelper.RevisionNumber = propValue.GetUniString()
                            End If
                        Case FileSystem.FSSummaryPropertyID.PID_SUBJECT
                            If ( _
                                statPropStg1.vt = FileSystem.PROPVARIANTDataType.VT_LPSTR) Then
                                fsPropertyHelper.Subject = propValue.GetAnsiString()
                            ElseIf ( _
                                statPropStg1.vt = FileSystem.PROPVARIANTDataType.VT_LPWSTR) Then
                                fsPropertyHelper.Subject = propValue.GetUniString()
                            End If
                        Case FileSystem.FSSummaryPropertyID.PID_TEMPLATE
                            If (statPropStg1.vt = FileSystem.PROPVARIANTDataType.VT_LPSTR) Then
                                fsPropertyHelper.Template = propValue.GetAnsiString()
                            ElseIf ( _
                                statPropStg1.vt = FileSystem.PROPVARIANTDataType.VT_LPWSTR) Then
                                fsPropertyHelper.Template = propValue.GetUniString()
                            End If
                        Case FileSystem.FSSummaryPropertyID.PID_TITLE
                            If (statPropStg1.vt = FileSystem.PROPVARIANTDataType.VT_LPSTR) Then
                                fsPropertyHelper.Title = propValue.GetAnsiString()
                            ElseIf ( _
                                statPropStg1.vt = FileSystem.PROPVARIANTDataType.VT_LPWSTR) Then
                                fsPropertyHelper.Title = propValue.GetUniString()
                            End If
                        ' Counts, dates and security are read through the Variant's typed getters
                        ' without a test of vt.
                        Case FileSystem.FSSummaryPropertyID.PID_CHARCOUNT
                            fsPropertyHelper.CharacterCount = propValue.GetInteger()
                        Case FileSystem.FSSummaryPropertyID.PID_PAGECOUNT
                            fsPropertyHelper.PageCount = propValue.GetInteger()
                        Case FileSystem.FSSummaryPropertyID.PID_WORDCOUNT
                            fsPropertyHelper.WordCount = propValue.GetInteger()
                        Case FileSystem.FSSummaryPropertyID.PID_CREATE_DTM
                            fsPropertyHelper.CreationTime = propValue.GetDate()
                        ' PID_EDITTIME fills two fields from the same value: EditTime through
                        ' GetDate, and TotalEditingTime through GetBinaryDate, which the property
                        ' setter then passes through CDate.
                        Case FileSystem.FSSummaryPropertyID.PID_EDITTIME
                            fsPropertyHelper.EditTime = propValue.GetDate()
                            fsPropertyHelper.TotalEditingTime = propValue.GetBinaryDate()
                        Case FileSystem.FSSummaryPropertyID.PID_LASTPRINTED
                            fsPropertyHelper.LastPrintedTime = propValue.GetDate()
                        Case FileSystem.FSSummaryPropertyID.PID_LASTSAVE_DTM
                            fsPropertyHelper.LastSaveTime = propValue.GetDate()
                        Case FileSystem.FSSummaryPropertyID.PID_THUMBNAIL
                            ' The thumbnail is kept as the Variant object itself; nothing here
                            ' decodes it.
                            fsPropertyHelper.Thumbnail = propValue
                        Case FileSystem.FSSummaryPropertyID.PID_SECURITY
                            fsPropertyHelper.Security = propValue.GetInteger()
                    End Select
                End If
            Loop While celtFetched <> 0
            ' Releases the enumerator, the set storage and the property set, once each, before
            ' returning the filled helper.
            System.Runtime.InteropServices.Marshal.ReleaseComObject(propEnum)
            System.Runtime.InteropServices.Marshal.ReleaseComObject(propertySetStorage)
            System.Runtime.InteropServices.Marshal.ReleaseComObject(propStorage)
            Return fsPropertyHelper
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Reads the standard summary property set from a structured-storage file into a new
    ''' FilePropertyReader; GetSummaryProperties sends every unmatched extension here. The open, the
    ''' missing-set case and the per-id mapping follow ReadInternetSiteProperties. The COM objects
    ''' are released in a Finally block once the property set is open.
    ''' </summary>
    Private Function ReadSummaryInformation(ByVal filePath As Object) As FileSystem.IFSSummaryProperties
        Try
            Dim fsPropertyHelper As FilePropertyReader = New FilePropertyReader()
            Dim propertySetStorage As FileSystem.IPropertySetStorage = Nothing
            ' The mode is ShareExclusive alone, so no write access is requested; a nonzero HRESULT
            ' still ends the read with an exception.
            Dim hresult As Integer = OleStorageNative.StgOpenStorageEx(CStr(filePath),
                                                                        FileSystem.FSFileOpenAttr.Type.ShareExclusive, FileSystem.StgFmt.Any, 0, 0, 0, _
                                                                        IID_IPropertySetStorage, propertySetStorage)
            If ( _
                       hresult) <> 0 Then
                Throw New Exception(
                    String.Format(StringTable.LookupText249(), CType( _
                        hresult, FileSystem.StorageHResults).ToString(), hresult))
            End If
            ' propertySetStorage1 refers to the same COM object as propertySetStorage. The later
            ' releases use propertySetStorage, so the object is released once.
            Dim propertySetStorage1 As FileSystem.IPropertySetStorage = propertySetStorage
            Dim propStorage As FileSystem.IPropertyStorage = Nothing
            ' Opens the set named by FmtID_SummaryInformation; a file with no such set takes the
            ' branch below and comes back with all defaults.
            hresult = propertySetStorage1.Open(FmtID_SummaryInformation, _
                                               FileSystem.FSFileOpenAttr.Type.ShareExclusive, propStorage)
            ' Both failure branches return before the inner Try, so the Finally below runs only
            ' once the property set is open.
            If (hresult <> 0) Then
                ' STG_E_FILENOTFOUND
                If (hresult = &H80030002) Then
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(propertySetStorage)
                    Return fsPropertyHelper
                Else
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(propertySetStorage)
                    If propStorage IsNot Nothing Then
                        System.Runtime.InteropServices.Marshal.ReleaseComObject(propStorage)
                    End If
                    Return fsPropertyHelper
                End If
            End If
            Dim propEnum As FileSystem.IEnumStatPropertyStorage = Nothing
            ' From here on the Finally releases the enumerator, if it was obtained, and both
            ' storages, whether the loop completes or throws. The outer catch then rewraps any
            ' exception.
            Try
            hresult = propStorage.Enum(propEnum)
            If (hresult <> 0) Then
                Throw New Exception(String.Format(StringTable.LookupText248(), hresult, _
                                                  Convert.ToString(hresult, 16), CType( _
                                                                                    hresult, FileSystem.StorageHResults).ToString()))
            End If
            Dim statStg As FileSystem.StatPropStg = New FileSystem.StatPropStg()
            Dim i As Int32 = 0
            Dim celtFetched As Int32 = 0

            Do
                Dim statPropStg1 As FileSystem.StatPropStg = New _
                    FileSystem.StatPropStg()
                hresult = propEnum.Next(1, statPropStg1, celtFetched)
                If celtFetched > 0 Then
                    Dim propertySpec As FileSystem.PropSpec = New FileSystem.PropSpec
                    propertySpec.propertyID = statPropStg1.propid
                    propertySpec.ulKind = 1
                    Dim propType As FileSystem.FSSummaryPropertyID = _
                        CType(statPropStg1.propid, FileSystem.FSSummaryPropertyID)
                    Dim propValue As FileSystem.Variant = New FileSystem.Variant
                    hresult = propStorage.ReadMultiple(1, propertySpec, propValue)

                    Select Case propType

                        Case FileSystem.FSSummaryPropertyID.PID_APPNAME
                            If (statPropStg1.vt = FileSystem.PROPVARIANTDataType.VT_LPSTR) Then
                                fsPropertyHelper.ApplicationName = propValue.GetAnsiString()
                            ElseIf (statPropStg1.vt = FileSystem.PROPVARIANTDataType.VT_LPWSTR) Then
                                fsPropertyHelper.ApplicationName = propValue.GetUniString()
                            End If
                        Case FileSystem.FSSummaryPropertyID.PID_AUTHOR
                            If ( _
                                statPropStg1.vt = FileSystem.PROPVARIANTDataType.VT_LPSTR) Then
                                fsPropertyHelper.Author = propValue.GetAnsiString()
                            ElseIf ( _
                                statPropStg1.vt = FileSystem.PROPVARIANTDataType.VT_LPWSTR) Then
                                fsPropertyHelper.Author = propValue.GetUniString()
                            End If
                        Case FileSystem.FSSummaryPropertyID.PID_COMMENTS
                            If ( _
                                statPropStg1.vt = FileSystem.PROPVARIANTDataType.VT_LPSTR) Then
                                fsPropertyHelper.Comments = propValue.GetAnsiString()
                            ElseIf ( _
                                statPropStg1.vt = FileSystem.PROPVARIANTDataType.VT_LPWSTR) Then
                                fsPropertyHelper.Comments = propValue.GetUniString()
                            End If
                        Case FileSystem.FSSummaryPropertyID.PID_KEYWORDS
                            If ( _
                                statPropStg1.vt = FileSystem.PROPVARIANTDataType.VT_LPSTR) Then
                                fsPropertyHelper.Keywords = propValue.GetAnsiString()
                            ElseIf ( _
                                statPropStg1.vt = FileSystem.PROPVARIANTDataType.VT_LPWSTR) Then
                                fsPropertyHelper.Keywords = propValue.GetUniString()
                            End If
                        Case FileSystem.FSSummaryPropertyID.PID_LASTAUTHOR
                            If (statPropStg1.vt = FileSystem.PROPVARIANTDataType.VT_LPSTR) Then
                                fsPropertyHelper.LastAuthor = propValue.GetAnsiString()
                            ElseIf ( _
                                statPropStg1.vt = FileSystem.PROPVARIANTDataType.VT_LPWSTR) Then
                                fsPropertyHelper.LastAuthor = propValue.GetUniString()
                            End If
                        Case FileSystem.FSSummaryPropertyID.PID_REVNUMBER
                            If (statPropStg1.vt = FileSystem.PROPVARIANTDataType.VT_LPSTR) Then
                                fsPropertyHelper.RevisionNumber = propValue.GetAnsiString()
                            ElseIf (statPropStg1.vt = FileSystem.PROPVARIANTDataType.VT_LPWSTR) Then
                                fsPropertyHelper.RevisionNumber = propValue.GetUniString()
                            End If
                        Case FileSystem.FSSummaryPropertyID.PID_SUBJECT
                            If ( _
                                statPropStg1.vt = FileSystem.PROPVARIANTDataType.VT_LPSTR) Then
                                fsPropertyHelper.Subject = propValue.GetAnsiString()
                            ElseIf ( _
                                statPropStg1.vt = FileSystem.PROPVARIANTDataType.VT_LPWSTR) Then
                                fsPropertyHelper.Subject = propValue.GetUniString()
                            End If
                        Case FileSystem.FSSummaryPropertyID.PID_TEMPLATE
                            If (statPropStg1.vt = FileSystem.PROPVARIANTDataType.VT_LPSTR) Then
                                fsPropertyHelper.Template = propValue.GetAnsiString()
                            ElseIf ( _
                                statPropStg1.vt = FileSystem.PROPVARIANTDataType.VT_LPWSTR) Then
                                fsPropertyHelper.Template = propValue.GetUniString()
                            End If
                        Case FileSystem.FSSummaryPropertyID.PID_TITLE
                            If (statPropStg1.vt = FileSystem.PROPVARIANTDataType.VT_LPSTR) Then
                                fsPropertyHelper.Title = propValue.GetAnsiString()
                            ElseIf ( _
                                statPropStg1.vt = FileSystem.PROPVARIANTDataType.VT_LPWSTR) Then
                                fsPropertyHelper.Title = propValue.GetUniString()
                            End If
                        Case FileSystem.FSSummaryPropertyID.PID_CHARCOUNT
                            fsPropertyHelper.CharacterCount = propValue.GetInteger()
                        Case FileSystem.FSSummaryPropertyID.PID_PAGECOUNT
                            fsPropertyHelper.PageCount = propValue.GetInteger()
                        Case FileSystem.FSSummaryPropertyID.PID_WORDCOUNT
                            fsPropertyHelper.WordCount = propValue.GetInteger()
                        Case FileSystem.FSSummaryPropertyID.PID_CREATE_DTM
                            fsPropertyHelper.CreationTime = propValue.GetDate()
                        ' As in ReadInternetSiteProperties, one edit-time value feeds both
                        ' EditTime and TotalEditingTime.
                        Case FileSystem.FSSummaryPropertyID.PID_EDITTIME
                            fsPropertyHelper.EditTime = propValue.GetDate()
                            fsPropertyHelper.TotalEditingTime = propValue.GetBinaryDate()
                        Case FileSystem.FSSummaryPropertyID.PID_LASTPRINTED
                            fsPropertyHelper.LastPrintedTime = propValue.GetDate()
                        Case FileSystem.FSSummaryPropertyID.PID_LASTSAVE_DTM
                            fsPropertyHelper.LastSaveTime = propValue.GetDate()
                        Case FileSystem.FSSummaryPropertyID.PID_THUMBNAIL
                            fsPropertyHelper.Thumbnail = propValue
                        Case FileSystem.FSSummaryPropertyID.PID_SECURITY
                            fsPropertyHelper.Security = propValue.GetInteger()
                    End Select
                End If
            Loop While celtFetched <> 0
            Finally
            ' propEnum is Nothing if Enum failed, hence the test. propStorage needs no test, since
            ' the method reaches this Try only once the set is open.
            If propEnum IsNot Nothing Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(propEnum)
            End If
            System.Runtime.InteropServices.Marshal.ReleaseComObject(propertySetStorage)
            System.Runtime.InteropServices.Marshal.ReleaseComObject(propStorage)
            End Try
            ' Runs after the Finally has released the COM objects; the returned helper keeps only
            ' values already read into its fields.
            Return fsPropertyHelper
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

#End Region

#Region "Xps Function"
    ''' <summary>
    ''' Opens the file in the shared m_PackageReader and returns that reader's SummaryProperties
    ''' object as is; nothing from this class is copied into it. Precondition: m_PackageReader is
    ''' assigned and close has not run.
    ''' </summary>
    Private Function ReadPackageSummary(ByVal filepath As String) As FileSystem.IFSSummaryProperties
        Try
            m_PackageReader.Open(filepath, True)
            Return m_PackageReader.SummaryProperties
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

#End Region

#Region "Get Advanced Property"

    ''' <summary>
    ''' Same as ReadPackageSummary but returns AdvancedProperties; each call opens the file again.
    ''' </summary>
    Private Function ReadPackageAdvancedProperties(ByVal filepath As String) As FileSystem.IFSAdvancedProperties
        Try
            m_PackageReader.Open(filepath, True)
            Return m_PackageReader.AdvancedProperties
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

#End Region

#Region "Wmv And Wma Function"

    ''' <summary>
    ''' Builds a new FilePropertyReader from three WMA/WMV tags: artist goes to Author, description
    ''' to Keywords and title to Title. Every other summary field keeps its default.
    ''' </summary>
    Private Function ReadWmaSummary(ByVal filepath As String) As FileSystem.IFSSummaryProperties
        Try
            Dim audioParser As t.WmaTagReader = New t.WmaTagReader(filepath)
            Dim fsAdudio As FilePropertyReader = New FilePropertyReader()
            fsAdudio.Author = audioParser.artist
            fsAdudio.Keywords = audioParser.description
            fsAdudio.Title = audioParser.title
            ' The tag reader is disposed after its three values are taken and before the filled
            ' object is returned.
            audioParser.Dispose()
            Return fsAdudio
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

#End Region

#Region "Mp3 Function"

    ''' <summary>
    ''' Same as ReadWmaSummary but for mp3 tags, except that the tag comment goes to Comments rather
    ''' than Keywords.
    ''' </summary>
    Private Function ReadMp3Summary(ByVal filepath As String) As FileSystem.IFSSummaryProperties
        Try
            Dim audioParser As t.Mp3TagReader = New t.Mp3TagReader(filepath)
            Dim fsAdudio As FilePropertyReader = New FilePropertyReader()
            fsAdudio.Author = audioParser.artist
            fsAdudio.Comments = audioParser.comment
            fsAdudio.Title = audioParser.title
            audioParser.Dispose()
            Return fsAdudio
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

#End Region

#Region "Image Functions"


    ''' <summary>
    ''' Function to Convert Title And comments Unicode
    ''' </summary>
    Private Function ReadUnicodeChars(ByVal e As Short) As String
        ' Reads e - 1 UTF-16 code units from m_BinaryReader and returns them as a string. The
        ' array's upper bound is (e - 3 + 2) - 1 = e - 2, and a VB array declared with upper bound
        ' e - 2 holds e - 1 items, matching the loop from 0 to e - 2. For e = 5 it reads four
        ' Int16 values, eight bytes, and returns four characters.
        Dim i As Integer
        Dim chars As Char()
        Try
            chars = New Char((e - 3 + 2) - 1) {}
            For i = 0 To e - 2 Step 1
                ' Convert.ToChar throws OverflowException for a negative Int16, so a code unit of
                ' &H8000 or above, read here as a signed value, fails the read.
                chars(i) = Convert.ToChar(m_BinaryReader.ReadInt16())
            Next i
            Return New String(chars)
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Has Property Function For the Image File
    ''' </summary>
    Private Function HasProperty(ByVal propId As Integer) As Boolean
        ' PropertyIdList holds the ids present in the open bitmap. Array.IndexOf returns -1 when
        ' propId is absent, so the result is True only for an id the image carries. m_Bitmap must
        ' be open.
        Try
            Return Convert.ToBoolean((Array.IndexOf(m_Bitmap.PropertyIdList, propId) > -1))
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Function to Read the Image FIle ( JPG, BMP,JPEG,GIF,THM,TIFf)
    ''' </summary>
    Private Function ReadImageSummary(ByVal filename As String) As FileSystem.IFSSummaryProperties
        Try
            ' Image.FromFile keeps the file open until the image is disposed, which the Dispose
            ' below does. CType throws if the decoded image is not a Bitmap, and the catch then
            ' reports its fixed message.
            m_Bitmap = CType(Image.FromFile(filename), Bitmap)
            Dim imageTagValues As FilePropertyReader = New FilePropertyReader()
            ' 305 and 40091 to 40095 are the ImageTagNames values written in decimal. Only the
            ' application name is read as ASCII; the other five are UTF-16. An absent tag gives
            ' the empty default.
            imageTagValues.ApplicationName = ( _
                GetAsciiProperty(305, "")) 'Application name
            imageTagValues.Title = _
                GetUnicodeProperty(40091, "") 'Title
            imageTagValues.Author = _
                GetUnicodeProperty(40093, "") 'Author
            imageTagValues.Comments = _
                GetUnicodeProperty(40092, "") 'Comments
            imageTagValues.Keywords = _
                GetUnicodeProperty(40094, "") 'Keywords
            imageTagValues.Subject = _
                GetUnicodeProperty(40095, "") 'Subject

            ' Disposed after the last property read, since every getter above reads m_Bitmap.
            m_Bitmap.Dispose()
            Return imageTagValues
        Catch
            ' Any failure, from the open to the last read, is replaced with one fixed StringTable
            ' message, and the original message is not kept.
            Throw New Exception(StringTable.LookupText246())
        End Try
    End Function

    ''' <summary>
    ''' Function to Get Image UniCode Property Values
    ''' </summary>
    Private Function GetUnicodeProperty(ByVal propId As Integer, Optional ByVal defaultValue As String = "") _
        As _
        String
        ' Returns the tag decoded as UTF-16 when the open bitmap has it, or defaultValue
        ' otherwise. HasProperty is checked first because GetPropertyItem throws for an id the
        ' image does not carry.
        Try
            If (HasProperty(propId) = True) Then
                Return DecodeUnicode( _
                    m_Bitmap.GetPropertyItem(propId).Value)
            End If
            Return defaultValue
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Function to Get Image other Property Value
    ''' </summary>
    Private Function GetAsciiProperty(ByVal propId As Integer, _
                        Optional ByVal defaultValue As String = "") As String
        Try
            ' Same pattern as GetUnicodeProperty, decoding the bytes as ASCII instead.
            If (HasProperty(propId) = True) Then
                Return DecodeAscii( _
                    m_Bitmap.GetPropertyItem(propId).Value)
            End If
            Return defaultValue
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Function to Get Image UnicodeValues 
    ''' </summary>
    Private Function DecodeUnicode(ByVal value As Byte()) As String
        Try
            ' Decodes the bytes as little-endian UTF-16. When the text ends with the LookupText245
            ' string, one character is removed: a 6-byte value gives three characters, and if the
            ' last one matches, two are returned.
            Dim myString As String = Encoding.Unicode.GetString(value)
            If (myString.EndsWith(StringTable.LookupText245())) Then


                myString = myString.Substring(0, myString.Length - 1)
            End If
            Return myString
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Function to get Other Property Values
    ''' </summary>
    Private Function DecodeAscii(ByVal value As Byte()) As String
        Try
            ' Decodes one character per byte, and Encoding.ASCII turns bytes above &H7F into '?'.
            ' The trailing trim works as in DecodeUnicode and removes one character.
            Dim myString As String = Encoding.ASCII.GetString(value)
            If (myString.EndsWith(StringTable.LookupText245())) Then


                myString = myString.Substring(0, myString.Length - 1)
            End If
            Return myString
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Xps Close Function
    ''' </summary>
    Public Sub close()
        Try
            ' Drops the reference to the package reader without calling anything on it. After
            ' this, ReadPackageSummary and ReadPackageAdvancedProperties fail until
            ' m_PackageReader is set again, so close belongs after the last package read.
            m_PackageReader = Nothing
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

#End Region

#End Region

End Class
End Namespace
