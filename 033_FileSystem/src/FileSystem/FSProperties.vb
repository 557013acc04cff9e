' Gathers document, media, image and mail metadata for a file path. It returns the data either as
' typed property objects or as dictionaries keyed by localized label strings. Each public entry
' point lowercases the file's extension and tests it against the private format enums or the
' OpenDocument constants. It then hands the file to one source: a per-format reader class, GDI+
' property items on a Bitmap, the XML document helper, or the OLE structured-storage property set
' read through COM. Typed results are fresh FSProperties instances filled through the private
' interface implementations, which SummaryEnum and AdvancedEnum flatten into dictionaries. The
' image path and readUnicodeString depend on the _imageFile and _propertyReader fields being set
' before their helpers run, and close only clears the XML helper.
Imports System.IO
Imports System.Text
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports Pelvera.Windows.Application.Logging

Namespace FileSystem

    Partial Friend Class FSProperties
        Implements IFSSummaryProperties, IFSAdvancedProperties

        ''' <summary>
        ''' Only member names matter here. GetSummaryProperties and GetSpecialPropertiesInfo pass
        ''' the lowercased extension, without its dot, to Enum.IsDefined, which compares names
        ''' case-sensitively. A new extension must therefore be added in lowercase and spelled as a
        ''' valid identifier. Both tif and tiff are listed because the extension text is matched
        ''' literally, with no aliasing.
        ''' </summary>
        Private Enum ImageFileFormats
            bmp
            jpg
            tiff
            tif
            png
            gif
            thm
            dxf
            ico
        End Enum

        ''' <summary>
        ''' These extensions go to the XML document helper for both summary and advanced properties.
        ''' GetSpecialPropertiesInfo has no branch for any of these names, so it returns Nothing for
        ''' them.
        ''' </summary>
        Private Enum XmlFileFormats
            docx
            pptx
            xlsx
            xltx
            potx
            ppsx
            dotx
            docm
            dotm
            xlsb
            xlsm
            pub
            wpd
        End Enum

        ''' <summary>
        ''' For mp3, summary values come from the reader's artist, comment and title, and special
        ''' values come from album, genre, track and year.
        ''' </summary>
        Private Enum Mp3FileFormats
            mp3
        End Enum

        ''' <summary>
        ''' wma and wmv share one reader type, so both get the same summary mapping in
        ''' GetWMAVProperties and the same six special fields in GetWAVSpecialProperties.
        ''' </summary>
        Private Enum WmavFileFormats
            wma
            wmv
        End Enum

        ''' <summary>
        ''' The explicit values are GDI+ property item IDs. They are searched for in the bitmap's
        ''' PropertyIdList and read with GetPropertyItem, so changing a value changes which item is
        ''' read, not just a label. GetImageSummaryInfo decodes ApplicationName as ASCII and the
        ''' other five as UTF-16 text.
        ''' </summary>
        Private Enum ImageTagNames As Integer
            Title = 40091
            Author = 40093
            Subject = 40095
            Keywords = 40094
            Comments = 40092
            ApplicationName = 305
        End Enum

        Private Enum PdfFileFormats
            pdf
        End Enum

        ''' <summary>
        ''' eml has its own reader, separate from the msg/oft reader, and the two produce
        ''' dictionaries with mostly shared keys.
        ''' </summary>
        Private Enum EmlFileFormats
            eml
        End Enum

        ''' <summary>
        ''' msg and oft share FsMsgSpecialPropertyReader. On that path, failures are logged and a
        ''' partial dictionary is returned instead of an exception.
        ''' </summary>
        Private Enum MsgFileFormats
            msg
            oft
        End Enum

        ''' <summary>
        ''' emf and wmf go to the metafile reader, not the bitmap reader used for ImageFileFormats,
        ''' so they report only size, resolution, frame count and pixel format.
        ''' </summary>
        Private Enum MetaFileFormats
            emf
            wmf
        End Enum

        ''' <summary>
        ''' zip and xps both go to the package reader, which reports entry names, counts, dates and
        ''' compression figures.
        ''' </summary>
        Private Enum PackageFileFormats
            zip
            xps
        End Enum

        Private Enum UrlFileFormat
            url
        End Enum

        Private Enum PsdDocument
            psd
        End Enum

        Private Enum AiDocument
            ai
        End Enum

        Private Enum MhtFileFormat
            mht
        End Enum
        ''' <summary>
        ''' Tested last in GetSpecialPropertiesInfo, after the OpenDocument string comparisons. The
        ''' member names are matched exactly as they stand.
        ''' </summary>
        Private Enum VisioFileFormats
            vsd
            fennodex
        End Enum

        ''' <summary>
        ''' Set by GetImageSummaryInfo and read by IsPropertyDefined and the GetProperty helpers,
        ''' which fail unless it holds an open image. Because it is an instance field, two image
        ''' reads running at once on the same FSProperties would overwrite each other's bitmap.
        ''' </summary>
        Dim _imageFile As Bitmap
        Dim _imageMetaFile As Metafile
        ''' <summary>
        ''' Shared helper for both XML readers. Each read calls Open on it again, and close sets it
        ''' to Nothing.
        ''' </summary>
        Dim XMLDocumentInfo As XMLDocSummaryPropertiesInfo
        ''' <summary>
        ''' Source for readUnicodeString, which advances it two bytes per character. It must be
        ''' positioned at the first code unit of a string before that call.
        ''' </summary>
        Dim _propertyReader As BinaryReader
        Dim hdrGUID As Guid
        Dim contentGUID As Guid
        Dim extendedContentGUID As Guid

        ''' <summary>
        ''' Each GUID property parses its resource string anew on every read. A malformed resource
        ''' therefore surfaces as a FormatException from whichever method first asks for it, not
        ''' when the object is built.
        ''' </summary>
        Private ReadOnly Property FmtID_SummaryInformation As Guid
            Get
                Dim FMTID_SummaryInfoGuid As New System.Guid(My.Strings.ise_FMTID_SummaryInformationGuidString)
                Return FMTID_SummaryInfoGuid
            End Get
        End Property
        ''' <summary>
        ''' Property set opened by GetInternetSummaryProperties in place of the summary-information
        ''' set used by GetOleSummaryProperties.
        ''' </summary>
        Private ReadOnly Property FMTID_InternetSite As Guid
            Get
                Dim FMTID_InternetSiteGuid As New System.Guid(My.Strings.ise_FMTID_InternetSiteGuidString)
                Return FMTID_InternetSiteGuid
            End Get
        End Property
        Private ReadOnly Property FMTID_DocSummaryInformation As Guid
            Get
                Dim FMTID_DocSummaryInformationGuid As New System.Guid(My.Strings.ise_FMTID_DocSummaryInformationGuidString)
                Return FMTID_DocSummaryInformationGuid
            End Get
        End Property
        Private ReadOnly Property FMTID_UserDefinedProperties As Guid
            Get
                Dim FMTID_UserDefinedPropertiesGuid As New System.Guid(My.Strings.ise_FMTID_UserDefinedPropertiesGuidString)
                Return FMTID_UserDefinedPropertiesGuid
            End Get
        End Property
        ''' <summary>
        ''' Interface ID passed to StgOpenStorageEx so the call hands back an IPropertySetStorage
        ''' for the file rather than a plain storage object.
        ''' </summary>
        Private ReadOnly Property IID_IPropertySetStorage As Guid
            Get
                Dim IID_IPropertySetStorageGuid As New System.Guid(My.Strings.lo_IID_IPropertySetStorageGuidString)
                Return IID_IPropertySetStorageGuid
            End Get
        End Property
        ''' <summary>
        ''' Unlike the enums, these constants keep the leading dot. They are compared with
        ''' String.Equals against the whole lowercased extension, so they must stay lowercase and
        ''' dotted to match.
        ''' </summary>
        Const ODGFORMAT As String = ".odg"
        Const ODTFORMAT As String = ".odt"
        Const ODPFORMAT As String = ".odp"
        Const ODSFORMAT As String = ".ods"
        Const OTTFORMAT As String = ".ott"

        ''' <summary>
        ''' Kind value put into PropSpec.ulKind so ReadMultiple selects each property by the numeric
        ''' ID taken from the enumerator rather than by name.
        ''' </summary>
        Const PRSPEC_PROPID As Integer = &H1

#Region "\IFolderTypeSummaryInfo#"
        ''' <summary>
        ''' Backing fields for IFSSummaryProperties. A new FSProperties starts with Nothing strings,
        ''' zero counts and DateTime.MinValue dates. Each reader overwrites only the fields it
        ''' finds, so absent metadata appears to callers as these defaults.
        ''' </summary>
        Private myTitle As String
        Private mySubject As String
        Private myAuthor As String
        Private myKeywords As String
        Private myComments As String
        Private myTemplate As String
        Private myLastAuthor As String
        Private myRevisionNumber As String
        ''' <summary>
        ''' Kept as DateTime even though the TotalEditingTime property exposes Object. The setter
        ''' converts with CDate, so anything assigned must be convertible to a date.
        ''' </summary>
        Private myTotalEditingTime As DateTime
        Private myEditTime As DateTime
        Private myLastPrintedTime As DateTime
        Private myCreationTime As DateTime
        Private myLastSaveTime As DateTime
        Private myPageCount As Integer
        Private myWordCount As Integer
        Private myCharCount As Integer
        ''' <summary>
        ''' Holds whatever object a reader assigns; the OLE readers store the whole Variant here.
        ''' </summary>
        Private myThumbnail As Object
        Private myCreatingApplication As String
        Private mySecurity As Integer
#End Region

#Region "\IFolderTypeAdvancedInfo#"
        ''' <summary>
        ''' Backing fields for IFSAdvancedProperties. myPresFormat is exposed through the public
        ''' PresentationFormat property instead of the interface.
        ''' </summary>
        Private myCategory As String
        Private mySample As String
        Private myPresFormat As String
        Private myByteCount As Integer
        Private myLineCount As Integer
        Private myParaCount As Integer
        Private mySlideCount As Integer
        Private myNoteCount As Integer
        Private myHiddenCount As Integer
        Private myMultiMediaClipCount As Integer
        Private myHeadingPair As Integer
        Private myDocParts As Integer
        Private myManager As String
        Private myComapany As String
        Private myLinksDirty As Boolean
        Private myCharacterCount As Integer
#End Region

        ''' <summary>
        ''' Copies the current summary fields into a new dictionary keyed by localized label
        ''' resources. Dictionary.Add throws on a duplicate key, so every resource used here must
        ''' resolve to distinct text. A clash ends the call with a plain Exception carrying only the
        ''' message. Title, Subject, Author, Keywords and Comments have no entries here, so callers
        ''' must read them through the interface.
        ''' </summary>
        Public Function SummaryEnum() As IDictionary(Of String, Object)
            Try
                Dim myDic As IDictionary(Of String, Object) = New Dictionary(Of String, Object)

                myDic.Add(My.Strings.flt_Application_Name, myCreatingApplication)
                myDic.Add(My.Strings.ihdv_Character_Count, myCharCount)
                myDic.Add(My.Strings.trt_Create_date_Time, myCreationTime)
                myDic.Add(My.Strings.hdir_Edit_Time, myEditTime)
                myDic.Add(My.Strings.iev_Last_Author, myLastAuthor)
                myDic.Add(My.Strings.jv_Last_Printed, myLastPrintedTime)
                myDic.Add(My.Strings.uotz_Last_saved_by, myLastSaveTime)
                myDic.Add(My.Strings.lh_Pages, myPageCount)
                myDic.Add(My.Strings.tf_Revision_number, myRevisionNumber)
                myDic.Add(My.Strings.bit_Security, mySecurity)
                myDic.Add(My.Strings.tj_Manager, myManager)
                myDic.Add(My.Strings.fr_Template, myTemplate)
                ' The thumbnail goes in exactly as stored, which for OLE files is the Variant
                ' object rather than an image.
                myDic.Add(My.Strings.rl_Thumbnail, myThumbnail)
                myDic.Add(My.Strings.alc_Total_editing_time, myTotalEditingTime)
                myDic.Add(My.Strings.vdgs_Word_count, myWordCount)

                Return myDic
            Catch ex As Exception
                ' Rethrowing as a new base Exception keeps only the message, and the original
                ' exception type and stack trace are not passed on. The same pattern recurs in
                ' most methods of this class, so callers can only catch Exception.
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Private interface implementations. Outside code reaches them only through
        ''' IFSSummaryProperties, while the readers in this class set them directly on new
        ''' FSProperties instances.
        ''' </summary>
        Private Property ApplicationName As String Implements IFSSummaryProperties.ApplicationName
            Get
                Return myCreatingApplication
            End Get
            Set(ByVal value As String)
                myCreatingApplication = value
            End Set
        End Property

        Private Property Author As String Implements IFSSummaryProperties.Author
            Get
                Return myAuthor
            End Get
            Set(ByVal value As String)
                myAuthor = value
            End Set
        End Property

        Private Property CharacterCount As Integer Implements IFSSummaryProperties.CharacterCount
            Get
                Return myCharCount
            End Get
            Set(ByVal value As Integer)
                myCharCount = value
            End Set
        End Property

        Private Property Comments As String Implements IFSSummaryProperties.Comments
            Get
                Return myComments
            End Get
            Set(ByVal value As String)
                myComments = value
            End Set
        End Property

        Private Property CreationTime As DateTime Implements IFSSummaryProperties.CreationTime
            Get
                Return myCreationTime
            End Get
            Set(ByVal value As DateTime)
                myCreationTime = value
            End Set
        End Property

        Private Property EditTime As DateTime Implements IFSSummaryProperties.EditTime
            Get
                Return myEditTime
            End Get
            Set(ByVal value As DateTime)
                myEditTime = value
            End Set
        End Property

        Private Property Keywords As String Implements IFSSummaryProperties.Keywords
            Get
                Return myKeywords
            End Get
            Set(ByVal value As String)
                myKeywords = value
            End Set
        End Property

        Private Property LastAuthor As String Implements IFSSummaryProperties.LastAuthor
            Get
                Return myLastAuthor
            End Get
            Set(ByVal value As String)
                myLastAuthor = value
            End Set
        End Property

        Private Property LastPrintedTime As DateTime Implements IFSSummaryProperties.LastPrintedTime
            Get
                Return myLastPrintedTime
            End Get
            Set(ByVal value As DateTime)
                myLastPrintedTime = value
            End Set
        End Property

        Private Property LastSaveTime As DateTime Implements IFSSummaryProperties.LastSaveTime
            Get
                Return myLastSaveTime
            End Get
            Set(ByVal value As DateTime)
                myLastSaveTime = value
            End Set
        End Property

        Private Property PageCount As Integer Implements IFSSummaryProperties.PageCount
            Get
                Return myPageCount
            End Get
            Set(ByVal value As Integer)
                myPageCount = value
            End Set
        End Property

        Private Property RevisionNumber As String Implements IFSSummaryProperties.RevisionNumber
            Get
                Return myRevisionNumber
            End Get
            Set(ByVal value As String)
                myRevisionNumber = value
            End Set
        End Property

        Private Property Security As Integer Implements IFSSummaryProperties.Security
            Get
                Return mySecurity
            End Get
            Set(ByVal value As Integer)
                mySecurity = value
            End Set
        End Property

        Private Property Subject As String Implements IFSSummaryProperties.Subject
            Get
                Return mySubject
            End Get
            Set(ByVal value As String)
                mySubject = value
            End Set
        End Property

        Private Property Template As String Implements IFSSummaryProperties.Template
            Get
                Return myTemplate
            End Get
            Set(ByVal value As String)
                myTemplate = value
            End Set
        End Property

        Private Property Thumbnail As Object Implements IFSSummaryProperties.Thumbnail
            Get
                Return myThumbnail
            End Get
            Set(ByVal value As Object)
                myThumbnail = value
            End Set
        End Property

        Private Property Title As String Implements IFSSummaryProperties.Title
            Get
                Return myTitle
            End Get
            Set(ByVal value As String)
                myTitle = value
            End Set
        End Property

        ''' <summary>
        ''' The getter returns the stored DateTime boxed as Object, and the setter runs CDate. A
        ''' value that cannot be converted throws InvalidCastException at assignment, which inside
        ''' the OLE readers ends the whole enumeration.
        ''' </summary>
        Private Property TotalEditingTime As Object Implements IFSSummaryProperties.TotalEditingTime
            Get
                Return myTotalEditingTime
            End Get
            Set(ByVal value As Object)
                myTotalEditingTime = CDate(value)
            End Set
        End Property

        Private Property WordCount As Integer Implements IFSSummaryProperties.WordCount
            Get
                Return myWordCount
            End Get
            Set(ByVal value As Integer)
                myWordCount = value
            End Set
        End Property

        ''' <summary>
        ''' Builds a dictionary from the advanced fields, separate from SummaryEnum's. The Manager
        ''' key appears in both, which causes no clash because each call creates its own dictionary.
        ''' myLinksDirty has no entry, and as with SummaryEnum every label resource must be distinct
        ''' or Add throws.
        ''' </summary>
        Public Function AdvancedEnum() As IDictionary(Of String, Object)
            Try
                Dim myDic As IDictionary(Of String, Object) = New Dictionary(Of String, Object)
                myDic.Add(My.Strings.flce_Category, myCategory)
                myDic.Add(My.Strings.ngtl_Presentation_Format, myPresFormat)
                myDic.Add(My.Strings.rd_Bytes, myByteCount)
                myDic.Add(My.Strings.rg_Lines, myLineCount)
                myDic.Add(My.Strings.rsy_Paragraphs, myParaCount)
                myDic.Add(My.Strings.alr_Slides, mySlideCount)
                myDic.Add(My.Strings.lov_Notes, myNoteCount)
                myDic.Add(My.Strings.wb_Hidden, myHiddenCount)
                myDic.Add(My.Strings.lfvp_MMClips, myMultiMediaClipCount)
                myDic.Add(My.Strings.tui_Headings_Pair, myHeadingPair)
                myDic.Add(My.Strings.tj_Manager, myManager)
                myDic.Add(My.Strings.th_Company, myComapany)
                myDic.Add(My.Strings.ahat_Character_Count_with_Spaces, myCharacterCount)
                Return myDic
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        Private Property Category As String Implements IFSAdvancedProperties.Category
            Get
                Return myCategory
            End Get
            Set(ByVal value As String)
                myCategory = value
            End Set
        End Property

        ''' <summary>
        ''' Public and not tied to IFSAdvancedProperties, and no reader in this class assigns it. It
        ''' reads back Nothing unless a caller sets it.
        ''' </summary>
        Public Property PresentationFormat As String
            Get
                Return myPresFormat
            End Get
            Set(ByVal value As String)
                myPresFormat = value
            End Set
        End Property

        Private Property ByteCount As Integer Implements IFSAdvancedProperties.ByteCount
            Get
                Return myByteCount
            End Get
            Set(ByVal value As Integer)
                myByteCount = value
            End Set
        End Property

        Private Property LineCount As Integer Implements IFSAdvancedProperties.LineCount
            Get
                Return myLineCount
            End Get
            Set(ByVal value As Integer)
                myLineCount = value
            End Set
        End Property

        Private Property ParagraphCount As Integer Implements IFSAdvancedProperties.ParagraphCount
            Get
                Return myParaCount
            End Get
            Set(ByVal value As Integer)
                myParaCount = value
            End Set
        End Property

        Private Property SlideCount As Integer Implements IFSAdvancedProperties.SlideCount
            Get
                Return mySlideCount
            End Get
            Set(ByVal value As Integer)
                mySlideCount = value
            End Set
        End Property

        Private Property NoteCount As Integer Implements IFSAdvancedProperties.NoteCount
            Get
                Return myNoteCount
            End Get
            Set(ByVal value As Integer)
                myNoteCount = value
            End Set
        End Property

        Private Property HiddenCount As Integer Implements IFSAdvancedProperties.HiddenCount
            Get
                Return myHiddenCount
            End Get
            Set(ByVal value As Integer)
                myHiddenCount = value
            End Set
        End Property

        Private Property MultiMediaClipCount As Integer Implements IFSAdvancedProperties.MultiMediaClipCount
            Get
                Return myMultiMediaClipCount
            End Get
            Set(ByVal value As Integer)
                myMultiMediaClipCount = value
            End Set
        End Property

        Private Property Manager As String Implements IFSAdvancedProperties.Manager
            Get
                Return myManager
            End Get
            Set(ByVal value As String)
                myManager = value
            End Set
        End Property

        ''' <summary>
        ''' The name is kept as spelled so it matches the interface member it implements; renaming
        ''' one without the other breaks the Implements clause.
        ''' </summary>
        Private Property Comapany As String Implements IFSAdvancedProperties.Comapany
            Get
                Return myComapany
            End Get
            Set(ByVal value As String)
                myComapany = value
            End Set
        End Property

        Private Property LinksDirty As Boolean Implements IFSAdvancedProperties.LinksDirty
            Get
                Return myLinksDirty
            End Get
            Set(ByVal value As Boolean)
                myLinksDirty = value
            End Set
        End Property

        Private Property CharacterCountWithSpaces As Integer Implements IFSAdvancedProperties.CharacterCountWithSpaces
            Get
                Return myCharacterCount
            End Get
            Set(ByVal value As Integer)
                myCharacterCount = value
            End Set
        End Property

        ''' <summary>
        ''' Picks one source by extension: images first, then wma/wmv, then XML-based documents,
        ''' then mp3, with everything else going to the OLE property-set reader. Example: Photo.JPG
        ''' lowercases to .jpg and Remove(0, 1) leaves jpg, which ImageFileFormats defines, so
        ''' GetImageSummaryInfo runs. report.doc yields doc, matches no enum and falls through. A
        ''' name with no extension gives an empty string, Remove(0, 1) then throws, and the catch
        ''' rethrows it as a plain Exception.
        ''' </summary>
        Public Function GetSummaryProperties(ByVal filename As String) As IFSSummaryProperties Implements IFSSummaryProperties.GetSummaryProperties
            Try
                'base the operation on the extension of the file passed
                If System.Enum.IsDefined(GetType(ImageFileFormats), LCase(Path.GetExtension(filename)).Remove(0, 1)) Then
                    Return GetImageSummaryInfo(filename)
                End If
                If System.Enum.IsDefined(GetType(WmavFileFormats), LCase(Path.GetExtension(filename)).Remove(0, 1)) Then
                    Return GetWMAVProperties(filename)
                End If
                If System.Enum.IsDefined(GetType(XmlFileFormats), LCase(Path.GetExtension(filename)).Remove(0, 1)) Then
                    Return GetXMLDocumentProperties(filename)
                End If
                If System.Enum.IsDefined(GetType(Mp3FileFormats), LCase(Path.GetExtension(filename)).Remove(0, 1)) Then
                    Return GetMP3Properties(filename)
                End If
                ' The fallback assumes a structured-storage file. Any other content makes
                ' StgOpenStorageEx return a failure code, which GetOleSummaryProperties turns into
                ' an exception.
                Return GetOleSummaryProperties(filename)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Only the XML-based formats have their own advanced reader here; every other extension
        ''' goes to GetAdvancedSummaryInfo. An empty extension fails in Remove(0, 1) just as in
        ''' GetSummaryProperties.
        ''' </summary>
        Public Function GetAdvancedSummaryProperties(ByVal filename As String) As IFSAdvancedProperties Implements IFSAdvancedProperties.GetAdvancedSummaryProperties
            Try
                If System.Enum.IsDefined(GetType(XmlFileFormats), LCase(Path.GetExtension(filename)).Remove(0, 1)) Then
                    Return GetXMLAdvancedDocumentProperties(filename)
                End If
                Return GetAdvancedSummaryInfo(filename)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Returns a format-specific dictionary or Nothing. Nothing means either that no branch
        ''' matched or that the chosen reader threw, because this catch swallows every exception.
        ''' Branches run in order and the first match returns, so an extension listed in two enums
        ''' would only ever reach the earlier branch. The msg/oft path is the one case that is not
        ''' all-or-nothing, since its reader logs failures and returns whatever entries it had
        ''' already added.
        ''' </summary>
        Public Function GetSpecialPropertiesInfo(ByVal filename As String) As IDictionary(Of String, Object)
            Try
                If System.Enum.IsDefined(GetType(ImageFileFormats), LCase(Path.GetExtension(filename)).Remove(0, 1)) Then
                    Return GetImageSpecialProperties(filename)
                End If
                If System.Enum.IsDefined(GetType(EmlFileFormats), LCase(Path.GetExtension(filename)).Remove(0, 1)) Then
                    Return GetEMLSpecialProperties(filename)
                End If
                If System.Enum.IsDefined(GetType(MsgFileFormats), LCase(Path.GetExtension(filename)).Remove(0, 1)) Then
                    Return GetMsgSpecialProperties(filename)
                End If
                If System.Enum.IsDefined(GetType(MetaFileFormats), LCase(Path.GetExtension(filename)).Remove(0, 1)) Then
                    Return GetImageMetafileSpecialProperties(filename)
                End If
                If System.Enum.IsDefined(GetType(PdfFileFormats), LCase(Path.GetExtension(filename)).Remove(0, 1)) Then
                    Return GetPDFSpecialProperties(filename)
                End If
                If System.Enum.IsDefined(GetType(WmavFileFormats), LCase(Path.GetExtension(filename)).Remove(0, 1)) Then
                    Return GetWAVSpecialProperties(filename)
                End If
                If System.Enum.IsDefined(GetType(PsdDocument), LCase(Path.GetExtension(filename)).Remove(0, 1)) Then
                    Return GetPsdSpecialProperties(filename)
                End If
                If System.Enum.IsDefined(GetType(Mp3FileFormats), LCase(Path.GetExtension(filename)).Remove(0, 1)) Then
                    Return GetMP3SpecialProperties(filename)
                End If
                If System.Enum.IsDefined(GetType(AiDocument), LCase(Path.GetExtension(filename)).Remove(0, 1)) Then
                    Return GetAiSpecialProperties(filename)
                End If
                If System.Enum.IsDefined(GetType(UrlFileFormat), LCase(Path.GetExtension(filename)).Remove(0, 1)) Then
                    Return GetUrlSpecialProperties(filename)
                End If
                If System.Enum.IsDefined(GetType(MhtFileFormat), LCase(Path.GetExtension(filename)).Remove(0, 1)) Then
                    Return GetMhtSpecialProperties(filename)
                End If
                If System.Enum.IsDefined(GetType(PackageFileFormats), LCase(Path.GetExtension(filename)).Remove(0, 1)) Then
                    Return GetPackageSpecialProperties(filename)
                End If
                ' OpenDocument checks compare the whole dotted extension, so they skip Remove. All
                ' five use the same reader class and differ only in the label resources used as
                ' keys.
                If (String.Equals(ODGFORMAT, LCase(Path.GetExtension(filename)))) Then
                    Return GetOdgSpecialProperties(filename)
                End If
                If (String.Equals(ODTFORMAT, LCase(Path.GetExtension(filename)))) Then
                    Return GetOdtSpecialProperties(filename)
                End If
                If (String.Equals(ODPFORMAT, LCase(Path.GetExtension(filename)))) Then
                    Return GetOdpSpecialProperties(filename)
                End If
                If (String.Equals(ODSFORMAT, LCase(Path.GetExtension(filename)))) Then
                    Return GetOdsSpecialProperties(filename)
                End If
                If (String.Equals(OTTFORMAT, LCase(Path.GetExtension(filename)))) Then
                    Return GetOttSpecialProperties(filename)
                End If
                If System.Enum.IsDefined(GetType(VisioFileFormats), LCase(Path.GetExtension(filename)).Remove(0, 1)) Then
                    Return GetVisioSpecialProperties(filename)
                End If
                ' Reached when no branch matched, so callers must handle Nothing as well as a
                ' dictionary.
                Return Nothing
            Catch ex As Exception
                'We are not throwing a exception here. If we can't get a particular set of 
                'special properties, a full exception in the get file info will not be appropriate
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Reads metafile width, height, dimensions, both resolutions and frame count. The pixel
        ''' format is stored as its ToString text rather than as the enum value, so consumers
        ''' compare strings.
        ''' </summary>
        Private Function GetImageMetafileSpecialProperties(ByVal filename As String) As IDictionary(Of String, Object)
            Try
                Dim mydic As IDictionary(Of String, Object) = New Dictionary(Of String, Object)
                Dim metaFileReader As FSImageMetaFileSpecialPropertyReader = New FSImageMetaFileSpecialPropertyReader(filename)

                mydic.Add(My.Strings.mrm_Width, metaFileReader.Width)
                mydic.Add(My.Strings.koa_Height, metaFileReader.Height)
                mydic.Add(My.Strings.iasc_Dimensions, metaFileReader.Dimensions)
                mydic.Add(My.Strings.mfd_Vertical_Resolution, metaFileReader.VerticalResolution)
                mydic.Add(My.Strings.hcq_Horizontal_resolution, metaFileReader.HorizontalResolution)
                mydic.Add(My.Strings.ikh_Frame_count, metaFileReader.FrameCount)
                mydic.Add(My.Strings.rj_Bits_per_pixel, metaFileReader.PixelFormat.ToString())

                Return mydic
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function
        ''' <summary>
        ''' Copies size, resolution, dates and creating software from the PSD reader. The Date Taken
        ''' entry holds the reader's DateTimeOriginal value.
        ''' </summary>
        Private Function GetPsdSpecialProperties(ByVal filename As String) As IDictionary(Of String, Object)
            Try
                Dim mydic As IDictionary(Of String, Object) = New Dictionary(Of String, Object)
                Dim psdReader As FSPsdSpecialPropertyReader = New FSPsdSpecialPropertyReader(filename)
                mydic.Add(My.Strings.mrm_Width, psdReader.Width)
                mydic.Add(My.Strings.koa_Height, psdReader.Height)
                mydic.Add(My.Strings.hcq_Horizontal_resolution, psdReader.HorizontalResolution)
                mydic.Add(My.Strings.mfd_Vertical_Resolution, psdReader.VerticalResolution)
                mydic.Add(My.Strings.iasc_Dimensions, psdReader.Dimensions)
                mydic.Add(My.Strings.rar_Date_Taken, psdReader.DateTimeOriginal)
                mydic.Add(My.Strings.us_Date_Modified, psdReader.DateTimeModified)
                mydic.Add(My.Strings.cs_Software_used, psdReader.CreationSoftware)
                Return mydic
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function
        ''' <summary>
        ''' Adobe Illustrator files yield only dates, creating software and the metadata date; no
        ''' size or resolution is read.
        ''' </summary>
        Private Function GetAiSpecialProperties(ByVal filename As String) As IDictionary(Of String, Object)
            Try
                Dim mydic As IDictionary(Of String, Object) = New Dictionary(Of String, Object)
                Dim aiReader As FSAiSpecialPropertyReader = New FSAiSpecialPropertyReader(filename)
                mydic.Add(My.Strings.rar_Date_Taken, aiReader.DateTimeOriginal)
                mydic.Add(My.Strings.us_Date_Modified, aiReader.DateTimeModified)
                mydic.Add(My.Strings.cs_Software_used, aiReader.CreationSoftware)
                mydic.Add(My.Strings.prof_Metadata_Date, aiReader.MetadataDate)
                Return mydic
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Copies a long list of bitmap metadata into one dictionary. Values are stored as the
        ''' reader returns them, except enum-like fields, which go in as ToString text, and
        ''' chrominance and Luminance, for which only the array Length is stored. If either array is
        ''' Nothing, reading Length throws, the call fails, and GetSpecialPropertiesInfo returns
        ''' Nothing. Several labels look alike, so each resource key must still resolve to distinct
        ''' text or Add throws on the repeat.
        ''' </summary>
        Private Function GetImageSpecialProperties(ByVal filename As String) As IDictionary(Of String, Object)
            Dim mydic As IDictionary(Of String, Object) = New Dictionary(Of String, Object)
            Try
                Dim imgReader As FSImageSpecialPropertyReader = New FSImageSpecialPropertyReader(filename)

                mydic.Add(My.Strings.td_Artist, imgReader.Artist)
                mydic.Add(My.Strings.rj_Bits_per_pixel, imgReader.BitsPerSample.ToString())
                mydic.Add(My.Strings.kl_Brightness, imgReader.Brightness)
                mydic.Add(My.Strings.edrf_Cell_Height, imgReader.CellHeight)
                mydic.Add(My.Strings.zzr_Cell_Width, imgReader.CellWidth)
                mydic.Add(My.Strings.qb_Chrominance, imgReader.chrominance.Length)
                mydic.Add(My.Strings.aqtn_Color_Representation, imgReader.ColorRepresentation)
                mydic.Add(My.Strings.btbx_Compressed_Bits_Per_Pixel, imgReader.CompBPP)
                mydic.Add(My.Strings.dftd_Compressed_Bits_Per_Pixel, imgReader.CompConfig)
                mydic.Add(My.Strings.atdc_Compression, imgReader.Compression)
                mydic.Add(My.Strings.tm_Copyright, imgReader.Copyright)
                mydic.Add(My.Strings.cs_Software_used, imgReader.CreationSoftware)
                mydic.Add(My.Strings.art_Date_Taken, imgReader.DateTimeDigitized)
                mydic.Add(My.Strings.ho_Date_Last_Modified, imgReader.DateTimeLastModified)
                mydic.Add(My.Strings.hp_Date_Taken_Original, imgReader.DateTimeOriginal)
                mydic.Add(My.Strings.alb_Caption, imgReader.Description)
                mydic.Add(My.Strings.iasc_Dimensions, imgReader.Dimensions)
                mydic.Add(My.Strings.pfur_Document_name, imgReader.DocumentName)
                mydic.Add(My.Strings.dtmj_Date_Taken_Subsec, imgReader.DTDigSS)
                mydic.Add(My.Strings.eia_Date_Taken_Subsec, imgReader.DTOrigSS)
                mydic.Add(My.Strings.bxw_Date_Taken_Subsec, imgReader.DTSubsec)
                mydic.Add(My.Strings.dq_Camera_Maker, imgReader.EquipmentMake)
                mydic.Add(My.Strings.fhm_Camera_Model, imgReader.EquipmentModel)
                mydic.Add(My.Strings.bnsg_Exposure_Bias, imgReader.ExposureBias)
                mydic.Add(My.Strings.dusf_Exposure_Index, imgReader.ExposureIndex)
                mydic.Add(My.Strings.pl_Program_Mode, imgReader.ExposureProgram.ToString())
                mydic.Add(My.Strings.ebej_Exposure_Time, imgReader.ExposureTime)
                mydic.Add(My.Strings.skh_Extra_samples, imgReader.ExtraSamples)
                mydic.Add(My.Strings.lh_File_source, imgReader.FileSource.ToString())
                mydic.Add(My.Strings.tl_Fill_Order, imgReader.FillOrder)
                mydic.Add(My.Strings.edr_Flash_energy, imgReader.FlashEnergy)
                mydic.Add(My.Strings.aqon_Focal_Length, imgReader.FocalLength)
                mydic.Add(My.Strings.ikpt_Flash_Mode, imgReader.FlashMode.ToString())
                mydic.Add(My.Strings.bas_Flash_Mode, imgReader.FNumber)
                mydic.Add(My.Strings.rone_Focal_plane_resolution_unit, imgReader.FocalResUnit.ToString())
                mydic.Add(My.Strings.rom_Focal_plane_XResolution, imgReader.FocalXRes)
                mydic.Add(My.Strings.rer_Focal_plane_YResolution, imgReader.FocalYRes)
                mydic.Add(My.Strings.hoa_Color_space, imgReader.ColorMap)
                ' Two frame-count entries come from different reader properties, FrameCount and
                ' NumberOfImageFrames, under different resource keys, so both can appear side by
                ' side.
                mydic.Add(My.Strings.ikh_Frame_count, imgReader.FrameCount)
                mydic.Add(My.Strings.ksqr_Frame_Count, imgReader.NumberOfImageFrames)
                mydic.Add(My.Strings.ehi_Gamma, imgReader.Gamma)
                mydic.Add(My.Strings.iou_FreeOffset, imgReader.FreeOffset)
                mydic.Add(My.Strings.iof_FreeByteCounts, imgReader.FreeByteCounts)
                mydic.Add(My.Strings.a_GPS_Altitude, imgReader.GPSAltitude)
                mydic.Add(My.Strings.itwn_GPSAltitudeRef, imgReader.GpsAltitudeRef)
                mydic.Add(My.Strings.pka_GpsDestBear, imgReader.GpsDestBear)
                mydic.Add(My.Strings.zncg_GpsDestBearRef, imgReader.GpsDestBearRef)
                mydic.Add(My.Strings.buy_GpsDestDist, imgReader.GpsDestDist)
                mydic.Add(My.Strings.ezm_GpsDestDistRef, imgReader.GpsDestDistRef)
                mydic.Add(My.Strings.fss_GpsDestLat, imgReader.GpsDestLat)
                mydic.Add(My.Strings.lch_GpsDestLatRef, imgReader.GpsDestLatRef)
                mydic.Add(My.Strings.rxz_GpsDestLong, imgReader.GpsDestLong)
                mydic.Add(My.Strings.cfkj_GpsDestLongRef, imgReader.GpsDestLongRef)
                mydic.Add(My.Strings.kdb_GpsGpsDop, imgReader.GpsGpsDop)
                mydic.Add(My.Strings.cfat_GpsGpsMeasureMode, imgReader.GpsGpsMeasureMode)
                mydic.Add(My.Strings.kyh_GpsGpsSatellites, imgReader.GpsGpsSatellites)
                mydic.Add(My.Strings.cfav_GpsGpsStatus, imgReader.GpsGpsStatus)
                mydic.Add(My.Strings.kgb_GpsGpsTime, imgReader.GpsGpsTime)
                mydic.Add(My.Strings.qq_GpsImgDir, imgReader.GPSImgDir)
                mydic.Add(My.Strings.cfk_GpsImgDirRef, imgReader.GpsImgDirRef)
                mydic.Add(My.Strings.bfq_GpsLatitudeRef, imgReader.GPSLatitudeRef)
                mydic.Add(My.Strings.csyr_GpsLongitudeRef, imgReader.GPSLongitudeRef)
                mydic.Add(My.Strings.dwo_GpsMapDatum, imgReader.GpsMapDatum)
                mydic.Add(My.Strings.zxh_GpsSpeed, imgReader.GPSSpeed)
                mydic.Add(My.Strings.dgd_GpsSpeedRef, imgReader.GpsSpeedRef)
                mydic.Add(My.Strings.th_GpsTrack, imgReader.GPSTrack)
                mydic.Add(My.Strings.chtb_GpsTrackRef, imgReader.GpsTrackRef)
                mydic.Add(My.Strings.afl_Gpsver, imgReader.GPsver)
                mydic.Add(My.Strings.bzyc_Halftone_Degree, imgReader.HalftoneDegree)
                mydic.Add(My.Strings.mmq_Halftone_Hints, imgReader.HalftoneHints)
                mydic.Add(My.Strings.doey_Halftone_Shape, imgReader.HalftoneShape.ToString())
                mydic.Add(My.Strings.fzad_Halftone_LPI, imgReader.HalftonLPI)
                mydic.Add(My.Strings.koa_Height, imgReader.Height)
                mydic.Add(My.Strings.hcq_Horizontal_resolution, imgReader.HorizontalResolution)
                mydic.Add(My.Strings.man_Host_Computer, imgReader.HostComputer)
                mydic.Add(My.Strings.iakt_ICC_Profile_Descriptor, imgReader.ICCProfileDescriptor)
                mydic.Add(My.Strings.acw_ICC_Profile_Length, imgReader.ICCProfileLength)
                mydic.Add(My.Strings.hrd_Image_Description, imgReader.ImageTitle)
                mydic.Add(My.Strings.amjr_Ink_Names, imgReader.InkNames)
                mydic.Add(My.Strings.kdq_JPEG_InterFormat, imgReader.JPEGInterFormat)
                mydic.Add(My.Strings.alpm_JPEG_InterLength, imgReader.JPEGInterLength)
                mydic.Add(My.Strings.nij_JPEG_Proc, imgReader.JPEGProc)
                mydic.Add(My.Strings.loup_Lens_aperture, imgReader.LensAperture)
                mydic.Add(My.Strings.kk_Light_Source, imgReader.LightSource.ToString())
                mydic.Add(My.Strings.kv_Luminance, imgReader.Luminance.Length)
                mydic.Add(My.Strings.km_Max_Aperture, imgReader.MaxAperture)
                mydic.Add(My.Strings.pky_MaxSampleValue, imgReader.MaxSampleValue)
                mydic.Add(My.Strings.iex_Metering_mode, imgReader.MeteringMode.ToString())
                mydic.Add(My.Strings.pf_MinSampleValue, imgReader.MinSampleValue)
                mydic.Add(My.Strings.keeb_New_Subfile_Type, imgReader.NewSubfileType)
                mydic.Add(My.Strings.kov_Orientation, imgReader.Orientation.ToString())
                mydic.Add(My.Strings.k_Page_Name, imgReader.PageName)
                mydic.Add(My.Strings.pr_Photometric, imgReader.PhotometricInterp)
                mydic.Add(My.Strings.gwt_Pixel_format, imgReader.PixelFormat.ToString())
                mydic.Add(My.Strings.kzb_Page_number, imgReader.PageNumber)
                mydic.Add(My.Strings.iko_Pixel_per_unit_X, imgReader.PixelPerUnitX)
                mydic.Add(My.Strings.zed_Pixel_per_unit_Y, imgReader.PixelPerUnitY)
                mydic.Add(My.Strings.egm_Pixel_Unit, imgReader.PixelUnit)
                mydic.Add(My.Strings.jfn_Pixel_X_Dimension, imgReader.PixXDim)
                mydic.Add(My.Strings.jfm_Pixel_Y_Dimension, imgReader.PixYDim)
                mydic.Add(My.Strings.ho_Planar_config, imgReader.PlanarConfig)
                mydic.Add(My.Strings.vc_Predictor, imgReader.Predictor)
                mydic.Add(My.Strings.vde_Print_Flags, imgReader.PrintFlags)
                mydic.Add(My.Strings.dzx_Reference_black_white, imgReader.REFBlackWhite)
                mydic.Add(My.Strings.bf_Resolution_unit, imgReader.ResolutionUnit)
                mydic.Add(My.Strings.sk_Resolution_X, imgReader.ResolutionX)
                mydic.Add(My.Strings.ab_Resolution_Y, imgReader.ResolutionY)
                mydic.Add(My.Strings.vz_Rows_per_strip, imgReader.RowsPerStrip)
                mydic.Add(My.Strings.lsk_Samples_per_pixel, imgReader.SamplesPerPixel)
                mydic.Add(My.Strings.nje_Sensing_method, imgReader.SensingMethod.ToString())
                mydic.Add(My.Strings.aite_Shutter_speed, imgReader.ShutterSpeed)
                mydic.Add(My.Strings.beig_Spectral_sense, imgReader.SpectralSense)
                mydic.Add(My.Strings.nup_Srgb_Rendering_Intent, imgReader.SrgbRenderingIntent)
                mydic.Add(My.Strings.hoab_StripBytesCount, imgReader.StripBytesCount)
                mydic.Add(My.Strings.lk_ColorSpace, imgReader.ColorSpace)
                mydic.Add(My.Strings.odfz_StripOffsets, imgReader.StripOffsets)
                mydic.Add(My.Strings.kuie_Subject_Distance, imgReader.SubjectDistance)
                mydic.Add(My.Strings.kng_Subject_LOC, imgReader.SubjectLoc)
                mydic.Add(My.Strings.bs_Target_Printer, imgReader.TargetPrinter)
                mydic.Add(My.Strings.ue_Thumbnail_ColorDepth, imgReader.ThumbnailColorDepth)
                mydic.Add(My.Strings.my_Thumbnail_CompressedSize, imgReader.ThumbnailCompressedSize)
                mydic.Add(My.Strings.tic_Thumbnail_Compression, imgReader.ThumbnailCompression)
                mydic.Add(My.Strings.ax_Thumbnail_EquipmentMake, imgReader.ThumbnailEquipmentMake)
                mydic.Add(My.Strings.ayb_Thumbnail_EquipmentModel, imgReader.ThumbnailEquipmentModel)
                mydic.Add(My.Strings.wpm_Thumbnail_Format, imgReader.ThumbnailFormat)
                mydic.Add(My.Strings.abcd_Thumbnail_Height, imgReader.ThumbnailHeight)
                mydic.Add(My.Strings.ma_Thumbnail_Caption, imgReader.ThumbnailImageDescription)
                mydic.Add(My.Strings.iro_Orientation, imgReader.Thumbnailorientation.ToString())
                mydic.Add(My.Strings.uail_Thumbnail_ResolutionUnit, imgReader.ThumbnailResolutionUnit)
                mydic.Add(My.Strings.aavl_Thumbnail_ResolutionX, imgReader.ThumbnailResolutionX)
                mydic.Add(My.Strings.ahax_Thumbnail_ResolutionY, imgReader.ThumbnailResolutionY)
                mydic.Add(My.Strings.vwfs_Thumbnail_Size, imgReader.ThumbnailSize)
                mydic.Add(My.Strings.adbs_Thumbnail_SoftwareUsed, imgReader.ThumbnailSoftwareUsed)
                mydic.Add(My.Strings.uqon_Thumbnail_StripOffsets, imgReader.ThumbnailStripOffsets)
                mydic.Add(My.Strings.bn_Thumbnail_Width, imgReader.ThumbnailWidth)
                mydic.Add(My.Strings.qmq_Version, imgReader.Version)
                mydic.Add(My.Strings.mfd_Vertical_Resolution, imgReader.VerticalResolution)
                mydic.Add(My.Strings.rky_White_Point, imgReader.WhitePoint)
                mydic.Add(My.Strings.mrm_Width, imgReader.Width)
                mydic.Add(My.Strings.wmi_ISO_Speed, imgReader.ISO)
                mydic.Add(My.Strings.usfk_XPosition, imgReader.XPosition)
                mydic.Add(My.Strings.aot_YcbCrCoefficients, imgReader.YCbCrCoefficients)
                mydic.Add(My.Strings.blg_Thumbnail_YCbCrCoefficients, imgReader.ThumbnailYCbCrCoefficients)
                mydic.Add(My.Strings.zyx_YCbCrPositioning, imgReader.YCbCrPositioning)
                mydic.Add(My.Strings.kzc_YPosition, imgReader.YPosition)
                mydic.Add(My.Strings.ams_YCbCrSubsampling, imgReader.YCbCrSubsampling)
                mydic.Add(My.Strings.bvfe_Transfer_Function, imgReader.TransferFunction)
                mydic.Add(My.Strings.bwaf_TileWidth, imgReader.TileWidth)
                mydic.Add(My.Strings.bwak_TileOffsets, imgReader.TileOffset)
                mydic.Add(My.Strings.bwal_TileLength, imgReader.TileLength)
                mydic.Add(My.Strings.bwan_TileByteCounts, imgReader.TileByteCounts)
                mydic.Add(My.Strings.av_Thumbnail_White_Point, imgReader.ThumbnailWhitePoint)
                mydic.Add(My.Strings.qrjs_Transfer_Function, imgReader.ThumbnailTransferFunction)
                mydic.Add(My.Strings.nc_Thumbnail_StripBytesCount, imgReader.ThumbnailStripBytesCount)
                mydic.Add(My.Strings.lsnh_SamplesPerPixel, imgReader.ThumbnailSamplesPerPixelCount)
                mydic.Add(My.Strings.acxj_RowsPerStrip, imgReader.ThumbnailRowsPerStripCount)
                mydic.Add(My.Strings.oof_Thumbnail_Reference_Black_and_White, imgReader.ThumbnailREFBlackWhite)
                mydic.Add(My.Strings.wigv_Thumbnail_row_bytes, imgReader.ThumbnailRawBytes)
                mydic.Add(My.Strings.wicq_Thumbnail_Primary_Chromaticities, imgReader.ThumbnailPrimaryChromaticities)
                mydic.Add(My.Strings.adbh_Thumbnail_Planes_Count, imgReader.ThumbnailPlanesCount)
                mydic.Add(My.Strings.si_Thumbnail_Planar_config, imgReader.ThumbnailPlanarConfig.ToString())
                mydic.Add(My.Strings.adbk_Thumbnail_Photometric_Interpretation, imgReader.ThumbnailPhotometricInterp)
                mydic.Add(My.Strings.ebai_Thumbnail_JPG_Format, imgReader.ThumbnailData)
                mydic.Add(My.Strings.abff_Thumbnail_Bits_Per_Sample_Count, imgReader.ThumbnailBitsPerSampleCount)
                mydic.Add(My.Strings.gyq_ThreshHolding, imgReader.ThreshHolding)
                mydic.Add(My.Strings.ask_T6Option, imgReader.T6Option)
                mydic.Add(My.Strings.bij_T4Option, imgReader.T4Option)
                mydic.Add(My.Strings.egd_SubfileType, imgReader.SubfileType)
                mydic.Add(My.Strings.hin_SpatialFRLength, imgReader.SpatialFRLength)
                mydic.Add(My.Strings.yk_SampleFormatCount, imgReader.SampleFormatCount)
                mydic.Add(My.Strings.uao_ResolutionYLengthUnit, imgReader.ResolutionYLengthUnit)
                mydic.Add(My.Strings.tnq_ResolutionXLengthUnit, imgReader.ResolutionXLengthUnit)
                mydic.Add(My.Strings.vjl_PrintFlagsVersion, imgReader.PrintFlagsVersion)
                mydic.Add(My.Strings.aadw_PrintFlagsCrop, imgReader.PrintFlagsCrop)
                mydic.Add(My.Strings.abdl_PrintFlagsBleedWidthScale, imgReader.PrintFlagsBleedWidthScale)
                mydic.Add(My.Strings.abdn_PrintFlagsBleedWidth, imgReader.PrintFlagsBleedWidth)
                mydic.Add(My.Strings.bscr_PrimaryChromaticities, imgReader.PrimaryChromaticities)
                mydic.Add(My.Strings.bldf_NumberOfInks, imgReader.NumberOfInks)
                mydic.Add(My.Strings.tye_JPEGRestartIntervalCount, imgReader.JPEGRestartIntervalCount)
                mydic.Add(My.Strings.tyh_JPEGQualityCount, imgReader.JPEGQualityCount)
                mydic.Add(My.Strings.bsaq_JPEGQTables, imgReader.JPEGQTables)
                mydic.Add(My.Strings.tyaj_JPEGPointTransformsCount, imgReader.JPEGPointTransformsCount)
                mydic.Add(My.Strings.bsag_JPEGHuffmanTablesCount, imgReader.JPEGLosslessPredictorsCount)
                mydic.Add(My.Strings.bsaf_JPEGDCTables, imgReader.JPEGDCTables)
                mydic.Add(My.Strings.bsah_JPEGACTables, imgReader.JPEGACTables)
                mydic.Add(My.Strings.bspd_InteroperabilityOffset, imgReader.InteropOffset)
                mydic.Add(My.Strings.amk_Ink_Set, imgReader.InkSet)
                mydic.Add(My.Strings.dmm_Halftone_Screen, imgReader.HalftoneScreen.ToString())
                mydic.Add(My.Strings.dhp_Halftone_Misc, imgReader.HalftoneMisc)
                mydic.Add(My.Strings.dgi_HalftoneLPI_Unit, imgReader.HalftoneLPIUnit.ToString())
                mydic.Add(My.Strings.pjnd_Gray_Response_Unit, imgReader.GrayResponseUnit.ToString())
                mydic.Add(My.Strings.ggu_Gray_Response_Curve, imgReader.GrayResponseCurve)
                mydic.Add(My.Strings.cfge_GPSLongitude, imgReader.GPSLongitude)
                mydic.Add(My.Strings.cfge_GPSLatitude, imgReader.GPSLatitude)
                mydic.Add(My.Strings.qbb_Specific_properties, imgReader.GpsIFDOffset)
                ' Disposal comes after every entry has been copied out, so no stored value needs
                ' the reader afterwards.
                imgReader.Dispose()
                Return mydic
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function
        ''' <summary>
        ''' Copies header, address and attachment fields from the EML reader. List-valued entries
        ''' such as AttachmentNames and the CC, Bcc and SendTo groups are stored as whatever
        ''' collection the reader returns. Counts and lists come from separate properties, so
        ''' nothing here checks that they agree.
        ''' </summary>
        Private Function GetEMLSpecialProperties(ByVal filename As String) As IDictionary(Of String, Object)
            Try
                Dim mydic As IDictionary(Of String, Object) = New Dictionary(Of String, Object)
                Dim emlReader As FSEMLSpecialPropertyReader = New FSEMLSpecialPropertyReader(filename)

                mydic.Add(My.Strings.ftvh_Attachment_Count, emlReader.AttachmentCount)
                mydic.Add(My.Strings.bru_Bcc_Count, emlReader.BccCount)
                mydic.Add(My.Strings.aa_Body, emlReader.Body)
                mydic.Add(My.Strings.we_Cc_Count, emlReader.CCCount)
                mydic.Add(My.Strings.xm_Content_Class, emlReader.ContentClass)
                mydic.Add(My.Strings.aew_From_Address, emlReader.FromAddress)
                mydic.Add(My.Strings.ajfl_From_Display_Name, emlReader.FromDisplayName)
                mydic.Add(My.Strings.cu_From_Host, emlReader.FromHost)
                mydic.Add(My.Strings.bbr_From_User, emlReader.FromUser)
                mydic.Add(My.Strings.frt_Has_Attachments, emlReader.HasAttachment)
                mydic.Add(My.Strings.ga_Headers_Count, emlReader.HeadersCount)
                mydic.Add(My.Strings.dr_Message_ID, emlReader.MessageID)
                mydic.Add(My.Strings.txj_Mimie_Version, emlReader.MimieVersion)
                mydic.Add(My.Strings.bse_Priority, emlReader.Priority)
                mydic.Add(My.Strings.lh_Received, emlReader.Received)
                mydic.Add(My.Strings.vkk_Reply_To_Address, emlReader.ReplyToAddress)
                mydic.Add(My.Strings.ctrs_Reply_To_Display_Name, emlReader.ReplyToDisplayName)
                mydic.Add(My.Strings.xcw_Reply_To_Host, emlReader.ReplyToHost)
                mydic.Add(My.Strings.afkg_Reply_To_User, emlReader.ReplyToUser)
                mydic.Add(My.Strings.bz_Return_Path, emlReader.Returnpath)
                mydic.Add(My.Strings.buy_SendTo_Count, emlReader.SendToCount)
                mydic.Add(My.Strings.apv_EML_Subject, emlReader.Subject)
                mydic.Add(My.Strings.blg_SendTo_Date, emlReader.Date)
                mydic.Add(My.Strings.rv_Xmimeole, emlReader.Xmimeole)
                mydic.Add(My.Strings.qh_Thread_Index, emlReader.ThreadIndex)
                mydic.Add(My.Strings.rcza_Attachment_IDs, emlReader.AttachmentIds)
                mydic.Add(My.Strings.ftvg_Attachment_Names, emlReader.AttachmentNames)
                mydic.Add(My.Strings.bbh_CC_Addresses, emlReader.CCAddresses)
                mydic.Add(My.Strings.ctu_CC_Display_Names, emlReader.CCDisplayNames)
                mydic.Add(My.Strings.fln_CC_Hosts, emlReader.CCHosts)
                mydic.Add(My.Strings.oy_CC_Users, emlReader.CCUsers)
                mydic.Add(My.Strings.xgm_Bcc_Addresses, emlReader.BccAddresses)
                mydic.Add(My.Strings.xgo_Bcc_Display_Names, emlReader.BccDisplayNames)
                mydic.Add(My.Strings.xhs_Bcc_Hosts, emlReader.BccHosts)
                mydic.Add(My.Strings.xht_Bcc_Users, emlReader.BccUsers)
                mydic.Add(My.Strings.ajz_SendTo_Display_Names, emlReader.SendToDisplayNames)
                mydic.Add(My.Strings.bsj_SendTo_Addresses, emlReader.SendToAddresses)
                mydic.Add(My.Strings.bsm_SendTo_Hosts, emlReader.SendToHosts)
                mydic.Add(My.Strings.bsn_SendTo_Users, emlReader.SendToUsers)
                emlReader.Dispose()
                Return mydic
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function
        ''' <summary>
        ''' Document-level fields come straight from the PDF reader. Page-specific ones (height,
        ''' orientation, size, name) are read for page index 0 only, so other pages' layout never
        ''' appears. PageLayout, PageMode and the orientation are stored as ToString text.
        ''' </summary>
        Private Function GetPDFSpecialProperties(ByVal filename As String) As IDictionary(Of String, Object)
            Dim mydic As IDictionary(Of String, Object) = New Dictionary(Of String, Object)
            Try
                Dim pdfReader As FSPDFSpecialPropertyReader = New FSPDFSpecialPropertyReader(filename)
                ' Fixed index passed to every per-page call below; changing it moves all four page
                ' entries to another page together.
                Dim pageno As Integer = 0

                mydic.Add(My.Strings.gu_Author, pdfReader.Author)
                mydic.Add(My.Strings.iov_Creation_Date, pdfReader.CreationDate)
                mydic.Add(My.Strings.bof_Creator, pdfReader.Creator)
                mydic.Add(My.Strings.md_Keywords, pdfReader.Keywords)
                mydic.Add(My.Strings.lzm_Modified_Date, pdfReader.ModifiedDate)
                mydic.Add(My.Strings.lh_Pages, pdfReader.PageCount)
                mydic.Add(My.Strings.ra_Producer, pdfReader.Producer)
                mydic.Add(My.Strings.hly_Title, pdfReader.Title)
                mydic.Add(My.Strings.vcsa_Version, pdfReader.Version)
                mydic.Add(My.Strings.gv_Subject, pdfReader.Subject)
                mydic.Add(My.Strings.lek_Page_Height, pdfReader.PageHeight(pageno))
                mydic.Add(My.Strings.mme_Page_Layout, pdfReader.PageLayout.ToString())
                mydic.Add(My.Strings.kyq_Page_Mode, pdfReader.PageMode.ToString())
                mydic.Add(My.Strings.mnu_Page_Orientation, pdfReader.PageOrientation(pageno).ToString())
                mydic.Add(My.Strings.aaas_Page_Size, pdfReader.PageSize(pageno))
                mydic.Add(My.Strings.gs_Page_Name, pdfReader.PageName(pageno))
                mydic.Add(My.Strings.dhv_Font_Names, pdfReader.FontNames)
                mydic.Add(My.Strings.dif_Font_Types, pdfReader.FontTypes)
                pdfReader.Dispose()
                Return mydic
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        Private Function GetWAVSpecialProperties(ByVal filename As String) As IDictionary(Of String, Object)
            Try
                Dim mydic As IDictionary(Of String, Object) = New Dictionary(Of String, Object)
                Dim wmavReader As FSWavSpecialPropertyReader.WMAVProperties = New FSWavSpecialPropertyReader.WMAVProperties(filename)
                mydic.Add(My.Strings.faea_Album, wmavReader.album)
                mydic.Add(My.Strings.tm_Copyright, wmavReader.copyright)
                mydic.Add(My.Strings.ff_Genre, wmavReader.genre)
                mydic.Add(My.Strings.iov_Rating, wmavReader.rating)
                mydic.Add(My.Strings.cfki_Track, wmavReader.track)
                mydic.Add(My.Strings.zad_Year, wmavReader.year)
                wmavReader.Dispose()
                Return mydic
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function
        Private Function GetMP3SpecialProperties(ByVal filename As String) As IDictionary(Of String, Object)
            Try
                Dim mydic As IDictionary(Of String, Object) = New Dictionary(Of String, Object)
                Dim mp3Reader As FSWavSpecialPropertyReader.MP3Properties = New FSWavSpecialPropertyReader.MP3Properties(filename)
                mydic.Add(My.Strings.faea_Album, mp3Reader.album)
                mydic.Add(My.Strings.ff_Genre, mp3Reader.genre)
                mydic.Add(My.Strings.cfki_Track, mp3Reader.track)
                mydic.Add(My.Strings.zad_Year, mp3Reader.year)
                mp3Reader.Dispose()
                Return mydic
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Unlike the other special readers, failures here are logged through ErrorLog and not
        ''' rethrown. The dictionary is created before the Try, so the function always returns it.
        ''' It is empty if the reader's constructor failed, or holds the entries added before the
        ''' failing line.
        ''' </summary>
        Private Function GetMsgSpecialProperties(ByVal filename As String) As IDictionary(Of String, Object)
            Dim myDic As IDictionary(Of String, Object) = New Dictionary(Of String, Object)
            Try
                Dim msgReader As FsMsgSpecialPropertyReader = New FsMsgSpecialPropertyReader(filename)
                myDic.Add(My.Strings.ftvh_Attachment_Count, msgReader.AttachmentCount)
                myDic.Add(My.Strings.aa_Body, msgReader.Body)
                myDic.Add(My.Strings.we_Cc_Count, msgReader.ccCount)
                myDic.Add(My.Strings.xm_Content_Class, msgReader.ContentClass)
                myDic.Add(My.Strings.aew_From_Address, msgReader.FromAddress)
                myDic.Add(My.Strings.ajfl_From_Display_Name, msgReader.FromDisplayName)
                myDic.Add(My.Strings.cu_From_Host, msgReader.FromHost)
                myDic.Add(My.Strings.bbr_From_User, msgReader.FromUser)
                myDic.Add(My.Strings.frt_Has_Attachments, msgReader.HasAttachment)
                myDic.Add(My.Strings.ga_Headers_Count, msgReader.HeadersCount)
                myDic.Add(My.Strings.dr_Message_ID, msgReader.MessageID)
                myDic.Add(My.Strings.txj_Mimie_Version, msgReader.MimieVersion)
                myDic.Add(My.Strings.lh_Received, msgReader.Received)
                myDic.Add(My.Strings.vkk_Reply_To_Address, msgReader.ReplyToAddress)
                myDic.Add(My.Strings.ctrs_Reply_To_Display_Name, msgReader.ReplyToDisplayName)
                myDic.Add(My.Strings.xcw_Reply_To_Host, msgReader.ReplyToHost)
                myDic.Add(My.Strings.afkg_Reply_To_User, msgReader.ReplyToUser)
                myDic.Add(My.Strings.bz_Return_Path, msgReader.Returnpath)
                myDic.Add(My.Strings.sgz_Sender, msgReader.Sender)
                ' SendTo.Count is read directly, so if SendTo is Nothing the exception stops
                ' filling at this entry and every later key is absent from the logged partial
                ' result.
                myDic.Add(My.Strings.buy_SendTo_Count, msgReader.SendTo.Count)
                myDic.Add(My.Strings.apv_EML_Subject, msgReader.Subject)
                ' Stored under the same SendTo date key that the EML and MHT paths use, so all
                ' three message formats share that label.
                myDic.Add(My.Strings.blg_SendTo_Date, msgReader._date)
                myDic.Add(My.Strings.rv_Xmimeole, msgReader.Xmimeole)
                myDic.Add(My.Strings.qh_Thread_Index, msgReader.ThreadIndex)
                myDic.Add(My.Strings.ftvg_Attachment_Names, msgReader.AttachmentNames)
                myDic.Add(My.Strings.bbh_CC_Addresses, msgReader.CCAddresses)
                myDic.Add(My.Strings.ctu_CC_Display_Names, msgReader.CCDisplayNames)
                myDic.Add(My.Strings.fln_CC_Hosts, msgReader.CCHosts)
                myDic.Add(My.Strings.oy_CC_Users, msgReader.CCUsers)
                myDic.Add(My.Strings.ajz_SendTo_Display_Names, msgReader.SendToDisplayNames)
                myDic.Add(My.Strings.bsj_SendTo_Addresses, msgReader.SendToAddresses)
                myDic.Add(My.Strings.bsm_SendTo_Hosts, msgReader.SendToHosts)
                myDic.Add(My.Strings.bsn_SendTo_Users, msgReader.SendToUsers)
                myDic.Add(My.Strings.ro_Recipient_Names, msgReader.RecipientNames)
                myDic.Add(My.Strings.uwk_Recipient_Address, msgReader.RecipientAddress)
                myDic.Add(My.Strings.fs_Message_Title, msgReader.Title)
                myDic.Add(My.Strings.ekn_Message_Submit_Time, msgReader.MessageSubmitTime)
                myDic.Add(My.Strings.efx_Message_Delivery_Time, msgReader.MessageDeliveryTime)
                myDic.Add(My.Strings.eoz_Message_Creation_Time, msgReader.MessageCreationTime)
                myDic.Add(My.Strings.mmtt_Message_Last_Modification_Time, msgReader.MessageLastModificationTime)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Strings.lah_FileSystem, My.Strings.avkw_Summary, ex.Message)
            End Try
            Return myDic
        End Function
        ''' <summary>
        ''' Reads the internet shortcut's target, icon file and index, hot key, feed URL and preview
        ''' settings as the reader reports them.
        ''' </summary>
        Private Function GetUrlSpecialProperties(ByVal filename As String) As IDictionary(Of String, Object)
            Try
                Dim mydic As IDictionary(Of String, Object) = New Dictionary(Of String, Object)
                Dim urlPropertyReader As FSInternetShortcutPropertyReader = New FSInternetShortcutPropertyReader(filename)
                mydic.Add(My.Strings.bty_Url, urlPropertyReader.Url)
                mydic.Add(My.Strings.abk_IconFile, urlPropertyReader.IconFile)
                mydic.Add(My.Strings.abm_IconIndex, urlPropertyReader.IconIndex)
                mydic.Add(My.Strings.aua_HotKey, urlPropertyReader.HotKey)
                mydic.Add(My.Strings.li_FeedURL, urlPropertyReader.FeedUrl)
                mydic.Add(My.Strings.cypz_Preview_Size, urlPropertyReader.PreviewSize)
                mydic.Add(My.Strings.idm_Live_Preview, urlPropertyReader.IsLivePreview)
                Return mydic
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function
        ''' <summary>
        ''' Package entries mix per-entry lists (file names, last-modified dates) with totals (file
        ''' count, sizes, ratio, method), all taken as returned by the reader.
        ''' </summary>
        Private Function GetPackageSpecialProperties(ByVal filename As String) As IDictionary(Of String, Object)
            Try
                Dim mydic As IDictionary(Of String, Object) = New Dictionary(Of String, Object)

                Dim fsPackageReader As FsPackageSpecialPropertyReader = New FsPackageSpecialPropertyReader(filename)
                mydic.Add(My.Strings.ecbp_FileNames, fsPackageReader.FileNames)
                mydic.Add(My.Strings.ecbo_FileCount, fsPackageReader.FileCount)
                mydic.Add(My.Strings.rkws_Last_Modified_Dates, fsPackageReader.LastModifiedDates)
                mydic.Add(My.Strings.bgx_Compression_Ratio, fsPackageReader.CompressionRatio)
                mydic.Add(My.Strings.dpj_CompressedSize, fsPackageReader.CompressedSize)
                mydic.Add(My.Strings.whw_UnCompressedSize, fsPackageReader.UnCompressedSize)
                mydic.Add(My.Strings.byw_CompressionMethod, fsPackageReader.CompressionMethod)
                Return mydic
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function
        ''' <summary>
        ''' Every OpenDocument variant reads the same eight fields from
        ''' FSOpenOfficeSpecialPropertyReader. Only the resource keys differ, so the shown labels
        ''' depend on the file type while the values come from identical properties.
        ''' </summary>
        Private Function GetOdgSpecialProperties(ByVal filename As String) As IDictionary(Of String, Object)
            Try
                Dim mydic As IDictionary(Of String, Object) = New Dictionary(Of String, Object)
                Dim openOfficeOdgReader As FSOpenOfficeSpecialPropertyReader = New FSOpenOfficeSpecialPropertyReader(filename)
                mydic.Add(My.Strings.brf_Odf_Author, openOfficeOdgReader.Author)
                mydic.Add(My.Strings.lh_Odf_Comment, openOfficeOdgReader.Comment)
                mydic.Add(My.Strings.iov_Odf_Creation_Date, openOfficeOdgReader.CreationDate)
                mydic.Add(My.Strings.md_Odf_Keywords, openOfficeOdgReader.Keywords)
                mydic.Add(My.Strings.bau_Odf_Modified, openOfficeOdgReader.Modified)
                mydic.Add(My.Strings.iga_Odf_RevisionNumber, openOfficeOdgReader.RevisionNumber)
                mydic.Add(My.Strings.du_Odf_Title, openOfficeOdgReader.Title)
                mydic.Add(My.Strings.cwgs_Odf_Total_Editing_Time, openOfficeOdgReader.TotalEditingTime)
                Return mydic
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function
        ''' <summary>
        ''' Same eight fields as the drawing case, keyed with the text-document label resources.
        ''' </summary>
        Private Function GetOdtSpecialProperties(ByVal filename As String) As IDictionary(Of String, Object)
            Try
                Dim mydic As IDictionary(Of String, Object) = New Dictionary(Of String, Object)
                Dim openOfficeOdtReader As FSOpenOfficeSpecialPropertyReader = New FSOpenOfficeSpecialPropertyReader(filename)
                mydic.Add(My.Strings.bto_OdtAuthor, openOfficeOdtReader.Author)
                mydic.Add(My.Strings.Xm_Odt_Comment, openOfficeOdtReader.Comment)
                mydic.Add(My.Strings.old_Odt_CreationDate, openOfficeOdtReader.CreationDate)
                mydic.Add(My.Strings.md_Odt_Keywords, openOfficeOdtReader.Keywords)
                mydic.Add(My.Strings.bmz_Odf_Modified, openOfficeOdtReader.Modified)
                mydic.Add(My.Strings.dk_Odt_RevisionNumber, openOfficeOdtReader.RevisionNumber)
                mydic.Add(My.Strings.anp_Odt_Title, openOfficeOdtReader.Title)
                mydic.Add(My.Strings.cio_Odf_Total_Editing_Time, openOfficeOdtReader.TotalEditingTime)
                Return mydic
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function
        ''' <summary>
        ''' Same eight fields, keyed with the generic label resources rather than ODF-specific ones.
        ''' </summary>
        Private Function GetOttSpecialProperties(ByVal filename As String) As IDictionary(Of String, Object)
            Try
                Dim mydic As IDictionary(Of String, Object) = New Dictionary(Of String, Object)
                Dim openOfficeOttReader As FSOpenOfficeSpecialPropertyReader = New FSOpenOfficeSpecialPropertyReader(filename)
                mydic.Add(My.Strings.yce_Author, openOfficeOttReader.Author)
                mydic.Add(My.Strings.ext_Comment, openOfficeOttReader.Comment)
                mydic.Add(My.Strings.eei_Creation_Date, openOfficeOttReader.CreationDate)
                mydic.Add(My.Strings.zbi_Keywords, openOfficeOttReader.Keywords)
                mydic.Add(My.Strings.zbh_Modified_Date, openOfficeOttReader.Modified)
                mydic.Add(My.Strings.zbg_Rev_Number, openOfficeOttReader.RevisionNumber)
                mydic.Add(My.Strings.pof_Title, openOfficeOttReader.Title)
                mydic.Add(My.Strings.etl_Total_Editing_Time, openOfficeOttReader.TotalEditingTime)
                Return mydic
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function
        ''' <summary>
        ''' Same eight fields, keyed with the presentation label resources.
        ''' </summary>
        Private Function GetOdpSpecialProperties(ByVal filename As String) As IDictionary(Of String, Object)
            Try
                Dim mydic As IDictionary(Of String, Object) = New Dictionary(Of String, Object)
                Dim openOfficeOdpReader As FSOpenOfficeSpecialPropertyReader = New FSOpenOfficeSpecialPropertyReader(filename)
                mydic.Add(My.Strings.dhx_OdfPresAuthor, openOfficeOdpReader.Author)
                mydic.Add(My.Strings.dhcj_OdfPresComment, openOfficeOdpReader.Comment)
                mydic.Add(My.Strings.evg_OdpCreationDate, openOfficeOdpReader.CreationDate)
                mydic.Add(My.Strings.zfu_Odp_Keywords, openOfficeOdpReader.Keywords)
                mydic.Add(My.Strings.doc_OdpModified, openOfficeOdpReader.Modified)
                mydic.Add(My.Strings.cu_Odp_RevisionNumber, openOfficeOdpReader.RevisionNumber)
                mydic.Add(My.Strings.woq_OdpTitle, openOfficeOdpReader.Title)
                mydic.Add(My.Strings.dch_TotalEditingTime, openOfficeOdpReader.TotalEditingTime)
                Return mydic
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function
        ''' <summary>
        ''' Same eight fields, keyed with the spreadsheet label resources.
        ''' </summary>
        Private Function GetOdsSpecialProperties(ByVal filename As String) As IDictionary(Of String, Object)
            Try
                Dim mydic As IDictionary(Of String, Object) = New Dictionary(Of String, Object)
                Dim openOfficeOdsReader As FSOpenOfficeSpecialPropertyReader = New FSOpenOfficeSpecialPropertyReader(filename)
                mydic.Add(My.Strings.bmv_OdsAuthor, openOfficeOdsReader.Author)
                mydic.Add(My.Strings.zld_OdsComment, openOfficeOdsReader.Comment)
                mydic.Add(My.Strings.ym_OdsCreationDate, openOfficeOdsReader.CreationDate)
                mydic.Add(My.Strings.amfu_OdsKeywords, openOfficeOdsReader.Keywords)
                mydic.Add(My.Strings.xk_OdsModifiedDate, openOfficeOdsReader.Modified)
                mydic.Add(My.Strings.ix_OdsRevisionNumber, openOfficeOdsReader.RevisionNumber)
                mydic.Add(My.Strings.gh_OdsTitle, openOfficeOdsReader.Title)
                mydic.Add(My.Strings.amey_OdsTotalEditingTime, openOfficeOdsReader.TotalEditingTime)
                Return mydic
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function
        ''' <summary>
        ''' MHT headers only; MessageDate is stored under the SendTo date key shared with the EML
        ''' and MSG paths.
        ''' </summary>
        Private Function GetMhtSpecialProperties(ByVal filename As String) As IDictionary(Of String, Object)
            Try
                Dim mydic As IDictionary(Of String, Object) = New Dictionary(Of String, Object)
                Dim MhtReader As FSMHTSpecialPropertyReader = New FSMHTSpecialPropertyReader(filename)
                mydic.Add(My.Strings.alu_From, MhtReader.From)
                mydic.Add(My.Strings.blg_SendTo_Date, MhtReader.MessageDate)
                mydic.Add(My.Strings.bw_MIME_Version, MhtReader.MIMEVersion)
                mydic.Add(My.Strings.dmh_Content_Type, MhtReader.ContentType)
                mydic.Add(My.Strings.bz_Mht_Subject, MhtReader.Subject)
                mydic.Add(My.Strings.ca_Mht_XMimeOle, MhtReader.XMimeOle)
                Return mydic
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Reads the internet-site property set of a structured-storage file through COM and maps
        ''' known summary IDs onto a new FSProperties. It follows the same open, enumerate and
        ''' read-one-at-a-time sequence as GetOleSummaryProperties. It differs by adding the
        ''' ReadWrite flag to the open and by using FMTID_InternetSite instead of the summary set. A
        ''' file without that set gives an empty result rather than an error.
        ''' </summary>
        Private Function GetInternetSummaryProperties(ByVal filename) As IFSSummaryProperties
            Dim hResults As Integer
            Dim PropertiesEnumerator As IEnumStatPropertyStorage
            Dim PropSetStorage As IPropertySetStorage
            Dim PropertyStorage As IPropertyStorage
            Dim Readitem As StatPropStg
            Dim ProcessedItem As StatPropStg
            Dim myProperties As FSProperties
            Dim myPropertyID As FSSummaryPropertyID
            Dim Specification As PropSpec
            Dim Value As [Variant]
            Try
                ' A fresh instance collects the values, so this object's own fields are left
                ' untouched, and IDs with no Case leave the new instance's defaults in place.
                myProperties = New FSProperties
                'Lets open the property set storage object for the file
                PropSetStorage = Nothing
                ' StgOpenStorageEx returns an HRESULT, where zero means success and PropSetStorage
                ' then holds the interface requested by IID_IPropertySetStorage. Any other code is
                ' cast to StorageHResults for the message, and a code that enum does not name
                ' prints as its number.
                hResults = StructuredStorage.StgOpenStorageEx(CType(filename, String), FSFileOpenAttr.Type.ShareExclusive Or FSFileOpenAttr.Type.ReadWrite, StgFmt.Any, 0, 0, 0, IID_IPropertySetStorage, PropSetStorage)
                If (hResults <> 0) Then
                    Throw New Exception(String.Format(My.Strings.pt__Could_not_retrieve_file_property_setification, CType(hResults, StorageHResults).ToString(), hResults))
                End If

                'Lets try to open the Summary Set Property for the property ste
                PropertyStorage = Nothing
                ' Opening the property set reuses the exclusive share flag. A nonzero result skips
                ' enumeration entirely and returns the empty instance.
                hResults = PropSetStorage.Open(FMTID_InternetSite, FSFileOpenAttr.Type.ShareExclusive, PropertyStorage)
                If (hResults <> 0) Then
                    'This error is expected, just skip the goose to the end
                    If (hResults = &H80030002) Then
                        'STG_E_FILENOTFOUND, because we haven't saved it yet
                        Marshal.ReleaseComObject(PropSetStorage)
                        Return myProperties
                    End If
                    Marshal.ReleaseComObject(PropSetStorage)
                    Marshal.ReleaseComObject(PropertyStorage)
                    Return myProperties
                End If

                'Get a property enumerator object for the property set
                PropertiesEnumerator = Nothing
                ' The enumerator walks every property in the opened set; a failure to create it is
                ' thrown with the code in decimal, hex and named form.
                hResults = PropertyStorage.Enum(PropertiesEnumerator)

                If (hResults <> 0) Then
                    Throw New Exception(String.Format(My.Strings.ek__Could_not_enumerate_specified_file_property_set__0___X___1___2_, hResults, Convert.ToString(hResults, 16), CType(hResults, StorageHResults).ToString()))
                End If

                'Reset the shape buffer to make sure it does not contain junk
                ProcessedItem = Nothing

                'Initialize 
                Dim aCount As Integer = 0
                ' Starts at zero but is overwritten by the first Next call before the loop
                ' condition is tested.
                Dim aCountOk As Integer = 0

                'Read the properties
                Do
                    ' Cleared on each pass so a fetch that returns nothing cannot leave the
                    ' previous entry's ID and type behind.
                    Readitem = Nothing
                    ' Next is asked for one entry per call, and aCountOk receives how many were
                    ' actually fetched. The loop stops as soon as it is zero, which is how the
                    ' enumerator signals the end of the set.
                    hResults = PropertiesEnumerator.Next(1, Readitem, aCountOk)

                    'Process all items that are successfully read
                    If (aCountOk > 0) Then
                        'Prepare the Specification parameter for ReadMultiple
                        Specification = Nothing
                        ' The enumerated entry's ID builds a one-element PropSpec, so ReadMultiple
                        ' fetches exactly that property's value into Value.
                        Specification.propertyID = Readitem.propid
                        Specification.ulKind = PRSPEC_PROPID

                        myPropertyID = Readitem.propid

                        'Prepare the value parameter
                        Value = Nothing

                        'Read the current property
                        hResults = PropertyStorage.ReadMultiple(1, Specification, Value)

                        'Process the current property
                        Select Case myPropertyID
                            Case FSSummaryPropertyID.PID_APPNAME
                                ' vt 30 is read as an ANSI string and vt 31 as a Unicode string
                                ' (VT_LPSTR and VT_LPWSTR). Any other type leaves the field at its
                                ' default, and the same test repeats for every text property
                                ' below.
                                If Readitem.vt = 30 Then
                                    myProperties.ApplicationName = Value.GetAnsiString
                                ElseIf Readitem.vt = 31 Then
                                    myProperties.ApplicationName = Value.GetUniString
                                End If
                            Case FSSummaryPropertyID.PID_AUTHOR
                                If Readitem.vt = 30 Then
                                    myProperties.Author = Value.GetAnsiString
                                ElseIf Readitem.vt = 31 Then
                                    myProperties.Author = Value.GetUniString
                                End If
                            Case FSSummaryPropertyID.PID_COMMENTS
                                If Readitem.vt = 30 Then
                                    myProperties.Comments = Value.GetAnsiString
                                ElseIf Readitem.vt = 31 Then
                                    myProperties.Comments = Value.GetUniString
                                End If
                            Case FSSummaryPropertyID.PID_KEYWORDS
                                If Readitem.vt = 30 Then
                                    myProperties.Keywords = Value.GetAnsiString
                                ElseIf Readitem.vt = 31 Then
                                    myProperties.Keywords = Value.GetUniString
                                End If
                            Case FSSummaryPropertyID.PID_LASTAUTHOR
                                If Readitem.vt = 30 Then
                                    myProperties.LastAuthor = Value.GetAnsiString
                                ElseIf Readitem.vt = 31 Then
                                    myProperties.LastAuthor = Value.GetUniString
                                End If
                            Case FSSummaryPropertyID.PID_REVNUMBER
                                If Readitem.vt = 30 Then
                                    myProperties.RevisionNumber = Value.GetAnsiString
                                ElseIf Readitem.vt = 31 Then
                                    myProperties.RevisionNumber = Value.GetUniString
                                End If
                            Case FSSummaryPropertyID.PID_SUBJECT
                                If Readitem.vt = 30 Then
                                    myProperties.Subject = Value.GetAnsiString
                                ElseIf Readitem.vt = 31 Then
                                    myProperties.Subject = Value.GetUniString
                                End If
                            Case FSSummaryPropertyID.PID_TEMPLATE
                                If Readitem.vt = 30 Then
                                    myProperties.Template = Value.GetAnsiString
                                ElseIf Readitem.vt = 31 Then
                                    myProperties.Template = Value.GetUniString
                                End If
                            Case FSSummaryPropertyID.PID_TITLE
                                If Readitem.vt = 30 Then
                                    myProperties.Title = Value.GetAnsiString
                                ElseIf Readitem.vt = 31 Then
                                    myProperties.Title = Value.GetUniString
                                End If
                            Case FSSummaryPropertyID.PID_CHARCOUNT
                                ' Counts are taken with GetInteger without checking vt, so the
                                ' stored type of these IDs is assumed.
                                myProperties.CharacterCount = Value.GetInteger
                            Case FSSummaryPropertyID.PID_PAGECOUNT
                                myProperties.PageCount = Value.GetInteger
                            Case FSSummaryPropertyID.PID_WORDCOUNT
                                myProperties.WordCount = Value.GetInteger
                            Case FSSummaryPropertyID.PID_CREATE_DTM
                                myProperties.CreationTime = Value.GetDate
                            Case FSSummaryPropertyID.PID_EDITTIME
                                ' The edit-time property feeds two fields: EditTime through
                                ' GetDate, and TotalEditingTime through GetBinaryDate, whose
                                ' result the setter converts with CDate.
                                myProperties.EditTime = Value.GetDate
                                myProperties.TotalEditingTime = Value.GetBinaryDate
                            Case FSSummaryPropertyID.PID_LASTPRINTED
                                myProperties.LastPrintedTime = Value.GetDate
                            Case FSSummaryPropertyID.PID_LASTSAVE_DTM
                                myProperties.LastSaveTime = Value.GetDate
                            Case FSSummaryPropertyID.PID_THUMBNAIL
                                ' The whole Variant is stored, so the thumbnail stays in Variant
                                ' form and callers must decode it themselves.
                                myProperties.Thumbnail = Value
                            Case FSSummaryPropertyID.PID_SECURITY
                                myProperties.Security = Value.GetInteger
                        End Select

                    End If
                Loop While aCountOk <> 0

                'Release objects
                Marshal.ReleaseComObject(PropertiesEnumerator)
                ' Released once enumeration ends: the enumerator first, then the set storage and
                ' the property storage.
                Marshal.ReleaseComObject(PropSetStorage)
                Marshal.ReleaseComObject(PropertyStorage)

                Return myProperties
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function
        ''' <summary>
        ''' Main fallback for GetSummaryProperties. It opens the file's property-set storage with
        ''' exclusive sharing, opens the summary-information set, enumerates every property and
        ''' copies known IDs into a new FSProperties. Example: an entry with vt 31 and the title ID
        ''' becomes Title through GetUniString, while an ID with no matching Case is read and then
        ''' ignored. If the set cannot be opened, an empty FSProperties comes back after releasing
        ''' what was obtained.
        ''' </summary>
        Private Function GetOleSummaryProperties(ByVal filename) As IFSSummaryProperties
            Dim hResults As Integer
            Dim PropertiesEnumerator As IEnumStatPropertyStorage
            Dim PropSetStorage As IPropertySetStorage
            Dim PropertyStorage As IPropertyStorage
            Dim Readitem As StatPropStg
            Dim ProcessedItem As StatPropStg
            Dim myProperties As FSProperties
            Dim myPropertyID As FSSummaryPropertyID
            Dim Specification As PropSpec
            Dim Value As [Variant]
            Try
                myProperties = New FSProperties
                'Lets open the property set storage object for the file
                PropSetStorage = Nothing
                ' Only ShareExclusive is passed here, whereas the internet-site reader adds
                ' ReadWrite. Exclusive sharing means the open can fail when the file is already
                ' open elsewhere, and that code is thrown with its StorageHResults name.
                hResults = StructuredStorage.StgOpenStorageEx(CType(filename, String), FSFileOpenAttr.Type.ShareExclusive, StgFmt.Any, 0, 0, 0, IID_IPropertySetStorage, PropSetStorage)
                If (hResults <> 0) Then
                    Throw New Exception(String.Format(My.Strings.pt__Could_not_retrieve_file_property_setification, CType(hResults, StorageHResults).ToString(), hResults))
                End If

                'Lets try to open the Summary Set Property for the property ste
                PropertyStorage = Nothing

                hResults = PropSetStorage.Open(FmtID_SummaryInformation, FSFileOpenAttr.Type.ShareExclusive, PropertyStorage)
                ' Any nonzero result from Open returns the empty instance rather than throwing, so
                ' a file without a summary set still yields a usable object.
                If (hResults <> 0) Then
                    'This error is expected, just skip the goose to the end
                    If (hResults = &H80030002) Then
                        'STG_E_FILENOTFOUND, because we haven't saved it yet
                        Marshal.ReleaseComObject(PropSetStorage)
                        ' &H80030002 is an Integer literal in Visual Basic, so it compares
                        ' directly with the HRESULT. In this not-found case only the set storage
                        ' is released, because no property storage was opened.
                        Return myProperties
                    End If
                    Marshal.ReleaseComObject(PropSetStorage)
                    ' Guarded because a failed Open can leave PropertyStorage as Nothing, and
                    ' Marshal.ReleaseComObject rejects Nothing with an ArgumentNullException.
                    If PropertyStorage IsNot Nothing Then
                        Marshal.ReleaseComObject(PropertyStorage)
                    End If
                    Return myProperties
                End If

                'Get a property enumerator object for the property set
                PropertiesEnumerator = Nothing
                hResults = PropertyStorage.Enum(PropertiesEnumerator)

                If (hResults <> 0) Then
                    ' The code appears in decimal, hex and named form. Example: &H80030002 is the
                    ' Integer -2147287038, and Convert.ToString with base 16 renders it as
                    ' 80030002.
                    Throw New Exception(String.Format(My.Strings.ek__Could_not_enumerate_specified_file_property_set__0___X___1___2_, hResults, Convert.ToString(hResults, 16), CType(hResults, StorageHResults).ToString()))
                End If

                'Reset the shape buffer to make sure it does not contain junk
                ProcessedItem = Nothing

                'Initialize 
                Dim aCount As Integer = 0
                Dim aCountOk As Integer = 0

                'Read the properties
                Do
                    Readitem = Nothing
                    hResults = PropertiesEnumerator.Next(1, Readitem, aCountOk)

                    'Process all items that are successfully read
                    If (aCountOk > 0) Then
                        'Prepare the Specification parameter for ReadMultiple
                        Specification = Nothing
                        Specification.propertyID = Readitem.propid
                        Specification.ulKind = PRSPEC_PROPID

                        ' Assigning the raw propid to an FSSummaryPropertyID lets the Select Case
                        ' match named IDs; any ID without a Case is skipped after its value has
                        ' already been read.
                        myPropertyID = Readitem.propid

                        'Prepare the value parameter
                        Value = Nothing

                        'Read the current property
                        hResults = PropertyStorage.ReadMultiple(1, Specification, Value)

                        'Process the current property
                        Select Case myPropertyID
                            Case FSSummaryPropertyID.PID_APPNAME
                                If Readitem.vt = 30 Then
                                    myProperties.ApplicationName = Value.GetAnsiString
                                ElseIf Readitem.vt = 31 Then
                                    myProperties.ApplicationName = Value.GetUniString
                                End If
                            Case FSSummaryPropertyID.PID_AUTHOR
                                If Readitem.vt = 30 Then
                                    myProperties.Author = Value.GetAnsiString
                                ElseIf Readitem.vt = 31 Then
                                    myProperties.Author = Value.GetUniString
                                End If
                            Case FSSummaryPropertyID.PID_COMMENTS
                                If Readitem.vt = 30 Then
                                    myProperties.Comments = Value.GetAnsiString
                                ElseIf Readitem.vt = 31 Then
                                    myProperties.Comments = Value.GetUniString
                                End If
                            Case FSSummaryPropertyID.PID_KEYWORDS
                                If Readitem.vt = 30 Then
                                    myProperties.Keywords = Value.GetAnsiString
                                ElseIf Readitem.vt = 31 Then
                                    myProperties.Keywords = Value.GetUniString
                                End If
                            Case FSSummaryPropertyID.PID_LASTAUTHOR
                                If Readitem.vt = 30 Then
                                    myProperties.LastAuthor = Value.GetAnsiString
                                ElseIf Readitem.vt = 31 Then
                                    myProperties.LastAuthor = Value.GetUniString
                                End If
                            Case FSSummaryPropertyID.PID_REVNUMBER
                                If Readitem.vt = 30 Then
                                    myProperties.RevisionNumber = Value.GetAnsiString
                                ElseIf Readitem.vt = 31 Then
                                    myProperties.RevisionNumber = Value.GetUniString
                                End If
                            Case FSSummaryPropertyID.PID_SUBJECT
                                If Readitem.vt = 30 Then
                                    myProperties.Subject = Value.GetAnsiString
                                ElseIf Readitem.vt = 31 Then
                                    myProperties.Subject = Value.GetUniString
                                End If
                            Case FSSummaryPropertyID.PID_TEMPLATE
                                If Readitem.vt = 30 Then
                                    myProperties.Template = Value.GetAnsiString
                                ElseIf Readitem.vt = 31 Then
                                    myProperties.Template = Value.GetUniString
                                End If
                            Case FSSummaryPropertyID.PID_TITLE
                                If Readitem.vt = 30 Then
                                    myProperties.Title = Value.GetAnsiString
                                ElseIf Readitem.vt = 31 Then
                                    myProperties.Title = Value.GetUniString
                                End If
                            Case FSSummaryPropertyID.PID_CHARCOUNT
                                myProperties.CharacterCount = Value.GetInteger
                            Case FSSummaryPropertyID.PID_PAGECOUNT
                                myProperties.PageCount = Value.GetInteger
                            Case FSSummaryPropertyID.PID_WORDCOUNT
                                myProperties.WordCount = Value.GetInteger
                            Case FSSummaryPropertyID.PID_CREATE_DTM
                                myProperties.CreationTime = Value.GetDate
                            Case FSSummaryPropertyID.PID_EDITTIME
                                myProperties.EditTime = Value.GetDate
                                myProperties.TotalEditingTime = Value.GetBinaryDate
                            Case FSSummaryPropertyID.PID_LASTPRINTED
                                myProperties.LastPrintedTime = Value.GetDate
                            Case FSSummaryPropertyID.PID_LASTSAVE_DTM
                                myProperties.LastSaveTime = Value.GetDate
                            Case FSSummaryPropertyID.PID_THUMBNAIL
                                myProperties.Thumbnail = Value
                            Case FSSummaryPropertyID.PID_SECURITY
                                myProperties.Security = Value.GetInteger
                        End Select

                    End If
                Loop While aCountOk <> 0

                'Release objects
                Marshal.ReleaseComObject(PropertiesEnumerator)
                Marshal.ReleaseComObject(PropSetStorage)
                Marshal.ReleaseComObject(PropertyStorage)

                Return myProperties
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try

        End Function

        ''' <summary>
        ''' Opens the file through the shared XMLDocumentInfo helper and returns its summary object
        ''' directly rather than a new FSProperties. The result therefore comes from that helper's
        ''' state, which the next Open call or close can change. The True argument is passed through
        ''' to Open unchanged.
        ''' </summary>
        Private Function GetXMLDocumentProperties(ByVal filename As String) As IFSSummaryProperties
            Try
                XMLDocumentInfo.Open(filename, True)
                Dim mysummprops = XMLDocumentInfo.SummaryProperties
                Return mysummprops
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function
        ''' <summary>
        ''' Uses the same helper as the summary call and reopens the file on every call, so summary
        ''' and advanced reads of one file each parse it separately.
        ''' </summary>
        Private Function GetXMLAdvancedDocumentProperties(ByVal filename As String) As IFSAdvancedProperties
            Try
                XMLDocumentInfo.Open(filename, True)
                Dim myXmlAdvProperties As IFSAdvancedProperties = XMLDocumentInfo.AdvancedProperties
                Return myXmlAdvProperties
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function
        ''' <summary>
        ''' Maps the reader's artist to Author, description to Keywords and title to Title, and
        ''' every other summary field keeps its default. The reader is disposed before returning
        ''' because only the copied values are kept.
        ''' </summary>
        Private Function GetWMAVProperties(ByVal filename As String) As IFSSummaryProperties
            Try
                Dim wmavprops As FSWavSpecialPropertyReader.WMAVProperties = New FSWavSpecialPropertyReader.WMAVProperties(filename)
                Dim myProperties As FSProperties = New FSProperties()
                myProperties.Author = wmavprops.artist
                myProperties.Keywords = wmavprops.description
                myProperties.Title = wmavprops.title
                wmavprops.Dispose()
                Return myProperties
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function
        ''' <summary>
        ''' Maps artist to Author, comment to Comments and title to Title. Unlike the WMA/WMV
        ''' mapping, the free-text tag lands in Comments rather than Keywords.
        ''' </summary>
        Private Function GetMP3Properties(ByVal filename As String) As IFSSummaryProperties
            Try
                Dim mp3props As FSWavSpecialPropertyReader.MP3Properties = New FSWavSpecialPropertyReader.MP3Properties(filename)
                Dim myProperties As FSProperties = New FSProperties()
                myProperties.Author = mp3props.artist
                myProperties.Comments = mp3props.comment
                myProperties.Title = mp3props.title
                mp3props.Dispose()
                Return myProperties
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function
        ''' <summary>
        ''' Reads PropertyLen - 1 UTF-16 code units from _propertyReader, treating PropertyLen as a
        ''' character count that includes one terminator, which is not read. Example: PropertyLen 6
        ''' sizes buff(4), five elements, reads five Int16 values (ten bytes) and returns five
        ''' characters; PropertyLen 1 gives an empty array and returns an empty string.
        ''' Convert.ToChar throws OverflowException on a negative Int16, so a code unit at or above
        ''' &amp;H8000 ends the read with an exception.
        ''' </summary>
        Private Function readUnicodeString(ByVal PropertyLen As Short) As String
            Try
                Dim buff(PropertyLen - 2) As Char
                Dim i As Integer
                For i = 0 To PropertyLen - 2
                    buff(i) = Convert.ToChar(_propertyReader.ReadInt16)
                Next
                Return New String(buff)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function
        ''' <summary>
        ''' Linear search of the current bitmap's PropertyIdList. It needs _imageFile to hold an
        ''' open image, so it only works between Image.FromFile and Dispose in GetImageSummaryInfo.
        ''' </summary>
        Private Function IsPropertyDefined(ByVal PID As Integer) As Boolean
            Try
                Return Convert.ToBoolean(Array.IndexOf(_imageFile.PropertyIdList, PID) > -1)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function
        ''' <summary>
        ''' Loads the image into the shared _imageFile field, reads six property items into a new
        ''' FSProperties, then disposes the image. The order matters: every helper call reads
        ''' _imageFile, so all of them must run after the load and before Dispose. Any failure,
        ''' including a file that is not a decodable image, is replaced by a generic unable-to-read
        ''' exception, so the original message is lost.
        ''' </summary>
        Private Function GetImageSummaryInfo(ByVal filename As String) As IFSSummaryProperties
            Try
                ' Image.FromFile keeps the file locked until the image is disposed, which happens
                ' at the end of this method.
                _imageFile = Image.FromFile(filename)
                Dim myProperty As FSProperties = New FSProperties()
                myProperty.Title = GetPropertyUniString(ImageTagNames.Title)
                ' Application name is stored as single-byte text, unlike the other tags, which are
                ' decoded as UTF-16.
                myProperty.ApplicationName = GetPropertyAsciiString(ImageTagNames.ApplicationName)
                myProperty.Author = GetPropertyUniString(ImageTagNames.Author)
                myProperty.Comments = GetPropertyUniString(ImageTagNames.Comments)
                myProperty.Keywords = GetPropertyUniString(ImageTagNames.Keywords)
                myProperty.Subject = GetPropertyUniString(ImageTagNames.Subject)
                _imageFile.Dispose()
                Return myProperty
            Catch
                Throw New Exception(My.Strings.fmt_Unable_to_read_specified_file)
            End Try

        End Function

        ''' <summary>
        ''' Returns DefaultValue, an empty string unless supplied, when the tag is absent, so absent
        ''' tags never throw. A present tag's bytes go through GetUniString.
        ''' </summary>
        Private Function GetPropertyUniString(ByVal PID As Integer, Optional ByVal DefaultValue As String = "") As String
            Try
                If IsPropertyDefined(PID) Then
                    Return GetUniString(_imageFile.GetPropertyItem(PID).Value)
                End If
                Return DefaultValue
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try

        End Function

        ''' <summary>
        ''' Same lookup as GetPropertyUniString, but the bytes are decoded as ASCII through
        ''' GetAsciiString.
        ''' </summary>
        Private Function GetPropertyAsciiString(ByVal PID As Integer, Optional ByVal DefaultValue As String = "") As String
            Try
                If IsPropertyDefined(PID) Then
                    Return GetAsciiString(_imageFile.GetPropertyItem(PID).Value)
                End If
                Return DefaultValue
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function
        ''' <summary>
        ''' Decodes the raw bytes with Encoding.Unicode at two bytes per character, then drops
        ''' exactly one final character when the text ends with the hl_ resource string. Example:
        ''' eight bytes decode to four characters, and if the end matches, three are returned. Only
        ''' one trailing occurrence is removed, so a value with several trailing matches keeps the
        ''' others.
        ''' </summary>
        Private Function GetUniString(ByVal PropertyValue() As Byte) As String
            Try
                Dim myString As String = System.Text.Encoding.Unicode.GetString(PropertyValue)

                If myString.EndsWith(My.Strings.hl_) Then
                    myString = myString.Substring(0, myString.Length - 1)
                End If
                Return myString
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function
        ''' <summary>
        ''' Same trimming as GetUniString, but one byte per character through Encoding.ASCII, which
        ''' turns bytes above 127 into question marks.
        ''' </summary>
        Private Function GetAsciiString(ByVal PropertyValue() As Byte) As String
            Try
                Dim myString As String = System.Text.Encoding.ASCII.GetString(PropertyValue)

                If myString.EndsWith(My.Strings.hl_) Then
                    myString = myString.Substring(0, myString.Length - 1)
                End If
                Return myString
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function
        ''' <summary>
        ''' Only clears the XML helper reference. No other field or open resource is touched, so the
        ''' image and property-reader fields keep whatever they last held.
        ''' </summary>
        Public Sub close()
            Try
                XMLDocumentInfo = Nothing
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Sub
    End Class
End Namespace
