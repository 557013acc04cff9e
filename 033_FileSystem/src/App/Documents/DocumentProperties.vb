' Reads document metadata from an Open XML package (a zip file) into three in-memory aggregates:
' summary, advanced and custom properties. Open clears the aggregates, records the file name, then
' hands itself to a nested PropertyReader that opens the zip and extracts up to three named XML
' entries into memory streams. Each entry is parsed by its own method and written straight into
' the owner's aggregate fields. The Summary, Advanced and Custom property getters return those
' same aggregate objects, so callers read whatever the last Open left there. Any failure is
' rethrown as a plain Exception that carries only the inner message.
#Region " Imports "

Imports System.Xml
Imports System.Xml.XPath
Imports System.IO

#End Region

Namespace App.Documents
''' <summary>
''' Property store for Open XML files. Callers must call Open before reading; until then the
''' aggregates hold default field values and IsOleFile reports false.
''' </summary>
Friend Class DocumentProperties
    Inherits PropertyStoreBase
    ' To aggregate the information for Summary properties
    Private SummaryAggregate As SummaryInfo = New SummaryInfo()
    ' To aggregate the information for Advanced properties
    Private AdvancedAggrgate As AdvancedInfo = New AdvancedInfo()
    ' To aggregate the information for Custom properties
    Private CustomAggregate As CustomInfo = New CustomInfo()
    ' Reader for the package properties
    Private _Reader As PropertyReader = Nothing
    ' Indicates whether the properties were read from the package
    Private vIso As Boolean = False
    ' Filename
    Dim _FileName As String = String.Empty

    ' Constructor
    Public Sub New()
        ' Only the base constructor runs; the aggregates come from the field initializers and are
        ' never replaced afterwards, only reset in place by Open.
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Release the property reader
    ''' </summary>
    ''' <param name="SaveBeforeClose"></param>
    Public Sub Close(ByVal SaveBeforeClose As Boolean)
        ' Only the reader reference is dropped; SaveBeforeClose is not consulted and the
        ' aggregates keep the values from the last Open, so the property getters still work after
        ' Close.
        _Reader = Nothing
    End Sub

    ''' <summary>
    ''' Returns whether the properties were read from the package
    ''' </summary>
    Public Overrides Property IsOleFile() As String
        Get
            ' The Boolean flag is converted to the String return type, so callers get "True" or
            ' "False". It becomes "True" only when an application or core entry was found in the
            ' package; a custom entry alone does not set it.
            Return vIso
        End Get
        Set(ByVal value As String)
        End Set
    End Property

    ''' <summary>
    ''' Open the filename and read its properties
    ''' </summary>
    ''' <param name="sFileName"></param>
    ''' <param name="_ReadOnly"></param>

    Public Sub Open(ByVal sFileName As String, ByVal _ReadOnly As Boolean)
        ' Assign the FileName
        _FileName = sFileName

        ' Clear the values read from any earlier file, keeping the same aggregate instances
        vIso = False
        ' Resetting in place, rather than creating new aggregates, means any reference a caller
        ' took earlier from SummaryProperties or AdvancedProperties now shows the new file's
        ' values. Without the reset, a second file lacking an entry would still show the first
        ' file's values for that entry.
        ResetFields(SummaryAggregate)
        ResetFields(AdvancedAggrgate)
        ' The custom aggregate is cleared rather than passed to ResetFields, because its
        ' dictionary is a public reference field that ResetFields would set to Nothing, and the
        ' later Clear and Add calls would then fail.
        CustomAggregate._customColl.Clear()

        ' _FileName must be assigned before this block, because OpenXmlPropertyReader copies the
        ' file name from this store when it is called.
        Try
            ' Instantiate a new instance of the property reader
            _Reader = New PropertyReader()
            ' Assign the property store to the reader
            _Reader.OpenXmlPropertyReader(Me)
            ' Read the properties from the Open XML file
            _Reader.ReadProperties()
        Catch ex As Exception
            ' Only the message is kept, so callers cannot tell a missing file, a zip failure or an
            ' XML error apart by exception type. Fields written before the failure stay set, since
            ' the reset has already run.
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Set every public instance field of the aggregate back to its default value
    ''' </summary>
    Private Shared Sub ResetFields(ByVal target As Object)
        ' Reflection covers every public instance field, including those added to SummaryInfo or
        ' AdvancedInfo later, so new fields are reset without changes here. Private fields and
        ' properties are not touched.
        For Each _Field As Reflection.FieldInfo In target.GetType().GetFields(Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance)
            ' For value types, Activator.CreateInstance yields the type's default: 0 for Integer,
            ' False for Boolean and DateTime.MinValue for DateTime.
            If _Field.FieldType.IsValueType Then
                _Field.SetValue(target, Activator.CreateInstance(_Field.FieldType))
            Else
                ' Reference-type fields (String, Object) become Nothing, which also clears field
                ' initializers such as _thumbnail.
                _Field.SetValue(target, Nothing)
            End If
        Next
    End Sub

    ''' <summary>
    ''' The setter discards the value, so the aggregate can only be changed through Open.
    ''' </summary>
    Public Overrides Property AdvancedProperties() As FileSystem.IFSAdvancedProperties
        Get
            Return Me.AdvancedAggrgate
        End Get
        Set(ByVal value As FileSystem.IFSAdvancedProperties)


        End Set
    End Property

    ''' <summary>
    ''' Returns the live CustomInfo whose dictionary is refilled by each Open.
    ''' </summary>
    Public Overrides Property CustomProperties() As FileSystem.IFSCustomProperties
        Get
            Return CustomAggregate

        End Get
        Set(ByVal value As FileSystem.IFSCustomProperties)

        End Set
    End Property

    ''' <summary>
    ''' Both the application entry and the core entry write into this same SummaryInfo, but into
    ''' different fields, so the order in which they are read does not change the result.
    ''' </summary>
    Public Overrides Property SummaryProperties() As FileSystem.IFSSummaryProperties
        Get
            Return Me.SummaryAggregate
        End Get
        Set(ByVal value As FileSystem.IFSSummaryProperties)


        End Set
    End Property

#Region " PropertyReader "

    ''' <summary>
    ''' Class to read the Properties from open xml format files
    ''' </summary>
    ''' <remarks></remarks>
    Public Class PropertyReader
        ' Object to the property store
        Dim _PropertyWriter As DocumentProperties = Nothing
        ' Filename
        Dim _FileName As String = String.Empty

        ' Constructor
        Public Sub New()

        End Sub
        ''' <summary>
        ''' Assign the property store and its file name
        ''' </summary>
        ''' <param name="propertyStore">DocumentProperties Object</param>

        Public Sub OpenXmlPropertyReader(ByVal propertyStore As DocumentProperties)
            ' Assign the property store object
            _PropertyWriter = propertyStore
            ' Assign the FileName
            _FileName = _PropertyWriter._FileName
        End Sub

        ''' <summary>
        ''' Read the properties from the package
        ''' </summary>
        Public Sub ReadProperties()
            ' A file that is not a zip is not an error: the method returns without reading
            ' anything, leaving the reset defaults in place and IsOleFile at "False".
            Try
                Dim _ZipFile As FileSystem.ZipFile = Nothing

                ' Open the zip file stream
                If FileSystem.ZipFile.IsZipFile(_FileName) Then
                    ' The file is opened read-only and stays open only for this Using block, so
                    ' every entry must be extracted before the block ends.
                    Using _FileStream As New FileStream(_FileName, FileMode.Open, FileAccess.Read)
                        Try
                            ' Read zip file 
                            _ZipFile = FileSystem.ZipFile.ReadZipFile(_FileStream)

                            ' The three entries are handled independently. An entry that is absent
                            ' leaves its fields at the defaults set by Open, while an entry that
                            ' fails to parse aborts the whole read.
                            If _ZipFile IsNot Nothing Then
                                ' Entry of the zip file
                                Dim _ZipEntry As FileSystem.ZipEntry = Nothing
                                ' Instantiate the constant variables for the entry names
                                Dim _ConstAppFileName As String = StringTable.LookupText029()
                                ' The entry names come from StringTable and are compared against
                                ' EntryFileNames with Contains, so a lookup text must match the
                                ' stored entry path exactly.
                                Dim _ConstCoreFileName As String = StringTable.LookupText030()
                                Dim _ConstCustomFileName As String = StringTable.LookupText031()
                                Dim _ConstRelFileName As String = StringTable.LookupText032()
                                Dim _ConstThuFileName As String = StringTable.LookupText033()
                                Dim _ConstOtherFileName1 As String = StringTable.LookupText034()
                                Dim _ConstOtherFileName2 As String = StringTable.LookupText035()
                                Dim _ConstDefaultFileName As String = StringTable.LookupText032()

                                ' Each entry is copied into a MemoryStream and rewound to position
                                ' 0 before parsing, because the XML reader reads from the current
                                ' position and Extract leaves the stream at its end.
                                Try
                                    ' Verify if App file exists
                                    If _ZipFile.EntryFileNames.Contains(_ConstAppFileName) Then
                                        ' Extracts the application properties entry
                                        _ZipEntry = _ZipFile(_ConstAppFileName)

                                        ' The flag is set before parsing starts, so it stays
                                        ' "True" even if ReadAppProperties then throws.
                                        If _ZipEntry IsNot Nothing Then
                                            ' Instantiate a new instance of the memory stream
                                            Dim _AppStream As New MemoryStream()
                                            ' Extract the entry
                                            _ZipEntry.Extract(_AppStream)
                                            ' Set the position of the stream
                                            _AppStream.Position = 0

                                            ' Flag that the properties were read from the package
                                            Me._PropertyWriter.vIso = True

                                            ' Read the Application Properties for the XML Open file
                                            ReadAppProperties(_AppStream)
                                            ' Close the entry
                                            _ZipEntry = Nothing
                                        End If
                                    End If
                                Catch ex As Exception
                                    ' Rewrapping here and again in each enclosing Catch nests the
                                    ' same message several times; the outermost exception still
                                    ' carries only the original text.
                                    Throw New Exception(ex.Message)
                                End Try

                                ' Core properties carry the title, subject, author, keywords,
                                ' comments, last-saved-by, revision, the three dates and the
                                ' category. They are read into SummaryInfo and also set the
                                ' IsOleFile flag.
                                Try
                                    ' Verify if Core file exists
                                    If _ZipFile.EntryFileNames.Contains(_ConstCoreFileName) Then
                                        ' Extracts the core properties entry
                                        _ZipEntry = _ZipFile(_ConstCoreFileName)

                                        If _ZipEntry IsNot Nothing Then
                                            ' Instantiate a new instance of the memory stream
                                            Dim _CoreStream As New MemoryStream()
                                            ' Extract the entry
                                            _ZipEntry.Extract(_CoreStream)
                                            ' Set the position of the stream
                                            _CoreStream.Position = 0

                                            ' Flag that the properties were read from the package
                                            _PropertyWriter.vIso = True

                                            ' Read the Core Properties for the XML open file
                                            ReadCoreProperties(_CoreStream)
                                            ' Close the entry
                                            _ZipEntry = Nothing
                                        End If
                                    End If
                                Catch ex As Exception
                                    Throw New Exception(ex.Message)
                                End Try


                                ' Custom properties go into the custom dictionary and do not
                                ' affect the IsOleFile flag.
                                Try
                                    ' Verify if Custom file exists
                                    If _ZipFile.EntryFileNames.Contains(_ConstCustomFileName) Then
                                        ' Extracts the custom properties entry
                                        _ZipEntry = _ZipFile(_ConstCustomFileName)

                                        If _ZipEntry IsNot Nothing Then
                                            ' Instantiate a new instance of the memory stream
                                            Dim _CustomStream As New MemoryStream()
                                            ' Extract the entry
                                            _ZipEntry.Extract(_CustomStream)
                                            ' Set the position of the stream
                                            _CustomStream.Position = 0

                                            ' Read the Custom Properties from the XML open file
                                            ReadCustomProperties(_CustomStream)
                                            ' Close the entry
                                            _ZipEntry = Nothing
                                        End If
                                    End If
                                Catch ex As Exception
                                    Throw New Exception(ex.Message)
                                End Try
                            End If
                        Catch ex As Exception
                            ' This also catches failures from ReadZipFile itself, for example a
                            ' file that IsZipFile accepted but that cannot be read as a whole.
                            Throw New Exception(ex.Message)
                        End Try
                    End Using
                End If
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Read the Application Properties from the open xml file
        ''' </summary>
        ''' <param name="appStream">Xml Stream</param>
        Public Sub ReadAppProperties(ByVal appStream As Stream)
            ' The stream is scanned node by node rather than loaded as a document, so only element
            ' names matter; nesting and order in the XML do not.
            Try
                ' Instantiate the XmlTextReader to read the stream and reader
                Dim _TextReader As New XmlTextReader(appStream)
                ' Disable DTD processing and external resolution
                _TextReader.DtdProcessing = DtdProcessing.Prohibit
                ' With DTD processing prohibited, an entry that contains a document type
                ' declaration makes Read throw, and the whole Open fails, instead of the
                ' declaration being processed or any external resource being fetched.
                _TextReader.XmlResolver = Nothing

                ' AdvancedProperty format assigned to the current document format
                Dim _AdvancedFormat As AdvancedInfo = Me._PropertyWriter.AdvancedAggrgate
                ' Sumary property format assigned to the current document format
                Dim _AppFormat As SummaryInfo = Me._PropertyWriter.SummaryAggregate

                ' Read visits every node, so an element that occurs more than once is simply
                ' assigned again and the last occurrence wins.
                While _TextReader.Read()
                    ' Name is the qualified name including any prefix, so a lookup text matches
                    ' only when the file uses the same prefix form. Unmatched names, including
                    ' those of all other nodes, are ignored.
                    Select Case _TextReader.Name
                        Case StringTable.LookupText016()
                            _AppFormat._applicationName = _TextReader.ReadString()
                        Case StringTable.LookupText017()
                            _AppFormat._template = _TextReader.ReadString()
                        Case StringTable.LookupText018()
                            ' TryParse writes 0 when the text is not a whole number; for example
                            ' "12.5" or an empty element leaves the field at 0 rather than failing
                            ' the read. _totalEditTime is declared As Object, so after the call it
                            ' holds a boxed Integer.
                            Int32.TryParse(_TextReader.ReadString(), _AppFormat._totalEditTime)
                        Case StringTable.LookupText019()
                            Int32.TryParse(_TextReader.ReadString(), _AppFormat._pagecount)
                        Case StringTable.LookupText020()
                            Int32.TryParse(_TextReader.ReadString(), _AppFormat._wordCount)
                        Case StringTable.LookupText021()
                            Int32.TryParse(_TextReader.ReadString(), _AppFormat._characterCount)
                        Case StringTable.LookupText022()
                            ' _documentSecurity is a String field, so the parsed number is written
                            ' back as its text (e.g. "2", or "0" on bad input), and the Security
                            ' property converts it back to Integer.
                            Int32.TryParse(_TextReader.ReadString(), _AppFormat._documentSecurity)
                        Case StringTable.LookupText023()
                            Int32.TryParse(_TextReader.ReadString(), _AdvancedFormat._lineCount)
                        Case StringTable.LookupText024()
                            Int32.TryParse(_TextReader.ReadString(), _AdvancedFormat._paragraphCount)
                        Case StringTable.LookupText025()
                            _AdvancedFormat._manager = _TextReader.ReadString()
                        Case StringTable.LookupText026()
                            _AdvancedFormat._company = _TextReader.ReadString()
                        Case StringTable.LookupText027()
                            Int32.TryParse(_TextReader.ReadString(), _AdvancedFormat._characterCountWithSpaces)
                        Case StringTable.LookupText028()
                            _AdvancedFormat._version = _TextReader.ReadString()
                        Case StringTable.LookupText036()
                            ' Boolean.TryParse accepts only "True" or "False" in any letter case;
                            ' any other text, such as "1", yields False.
                            Boolean.TryParse(_TextReader.ReadString(), _AdvancedFormat._sharedDocument)
                        Case StringTable.LookupText037()
                            _AdvancedFormat._presentationFormat = _TextReader.ReadString()
                        Case StringTable.LookupText038()
                            Int32.TryParse(_TextReader.ReadString(), _AdvancedFormat._slideCount)
                        Case StringTable.LookupText039()
                            Int32.TryParse(_TextReader.ReadString(), _AdvancedFormat._noteCount)
                        Case StringTable.LookupText040()
                            Int32.TryParse(_TextReader.ReadString(), _AdvancedFormat._hiddenSlideCount)
                        Case StringTable.LookupText041()
                            Int32.TryParse(_TextReader.ReadString(), _AdvancedFormat._multimediaClipCount)
                    End Select
                End While
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Read the Core Properties from the Open xml file
        ''' </summary>
        ''' <param name="coreStream"></param>
        Public Sub ReadCoreProperties(ByVal coreStream As Stream)
            ' Fills the core (descriptive) fields of SummaryInfo using the same streaming scan,
            ' DTD prohibition and qualified-name matching as ReadAppProperties.
            Try
                ' Instantiate the XmlTextReader to read the stream and reader
                Dim _TextReader As New XmlTextReader(coreStream)
                ' Disable DTD processing and external resolution
                _TextReader.DtdProcessing = DtdProcessing.Prohibit
                _TextReader.XmlResolver = Nothing
                ' Sumary property format assigned to the current document format
                Dim _AppFormat As SummaryInfo = Me._PropertyWriter.SummaryAggregate
                ' The initial value is always replaced before use, because each date case parses
                ' into it first.
                Dim _StringDate As Date = Date.UtcNow
                While _TextReader.Read()
                    ' Unlike the numeric cases of the application read, the date cases use CDate,
                    ' which throws on text it cannot parse. One malformed date therefore aborts
                    ' the core read and, through the rethrows, the whole Open.
                    Select Case _TextReader.Name
                        Case StringTable.LookupText005()
                            _AppFormat._title = _TextReader.ReadString()
                        Case StringTable.LookupText006()
                            _AppFormat._subject = _TextReader.ReadString()
                        Case StringTable.LookupText007()
                            _AppFormat._author = _TextReader.ReadString()
                        Case StringTable.LookupText008()
                            _AppFormat._keywords = _TextReader.ReadString()
                        Case StringTable.LookupText009()
                            _AppFormat._comments = _TextReader.ReadString()
                        Case StringTable.LookupText010()
                            _AppFormat._lastSavedBy = _TextReader.ReadString()
                        Case StringTable.LookupText011()
                            _AppFormat._revisionNumber = _TextReader.ReadString()
                        Case StringTable.LookupText012()
                            ' ToLocalTime treats a value of Unspecified kind as UTC and converts
                            ' it to the machine's time zone, so the stored dates depend on the
                            ' local zone of the process.
                            _StringDate = CDate(_TextReader.ReadString())
                            _AppFormat._dateCreated = _StringDate.ToLocalTime()
                        Case StringTable.LookupText013()
                            _StringDate = CDate(_TextReader.ReadString())
                            _AppFormat._dateLastSaved = _StringDate.ToLocalTime()
                        Case StringTable.LookupText014()
                            _StringDate = CDate(_TextReader.ReadString())
                            _AppFormat._dateLastPrinted = _StringDate.ToLocalTime()
                        Case StringTable.LookupText015()
                            _AppFormat._category = _TextReader.ReadString()
                    End Select
                End While
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Read the Custom Properties from the custom properties entry
        ''' </summary>
        ''' <param name="customStream">Custom stream</param>
        Private Sub ReadCustomProperties(ByRef customStream As Stream)
            ' Loads the custom entry as a whole XmlDocument, because nodes are selected by an
            ' XPath query with a namespace prefix rather than by scanning names. Each matched node
            ' becomes one dictionary entry.
            Try
                ' A Nothing stream is skipped silently and leaves the dictionary as Open cleared
                ' it.
                If customStream IsNot Nothing Then
                    ' Instantiate the XmlTextReader to read the custom stream and reader
                    Dim _TextReader As New XmlTextReader(customStream)
                    ' Disable DTD processing and external resolution
                    _TextReader.DtdProcessing = DtdProcessing.Prohibit
                    ' After loading, the prefix from LookupText001 is bound to the value of a
                    ' root-element attribute, and the XPath query uses that prefix. If the root
                    ' lacks that attribute, Attributes returns Nothing and reading .Value throws,
                    ' so a document without it yields no custom properties and fails the Open.
                    _TextReader.XmlResolver = Nothing
                    ' The CustomProperties Format of the current document
                    Dim _CustomProperty As CustomInfo = Me._PropertyWriter.CustomAggregate
                    ' Instantiate a new instance of XmlDocument
                    Dim _XDocument As XmlDocument = Nothing
                    ' Declare a namespace
                    Dim _Namespace As XmlNamespaceManager = Nothing

                    ' Instantiate the XmlDocument
                    _XDocument = New XmlDocument()
                    ' Load the Xml Reader
                    _XDocument.Load(_TextReader)
                    ' Instantiate the namespace manager
                    _Namespace = New XmlNamespaceManager(_TextReader.NameTable)
                    ' Assign a default namespace
                    _Namespace.AddNamespace(StringTable.LookupText001(), _XDocument.DocumentElement.Attributes(StringTable.LookupText002()).Value)

                    ' Select the custom property nodes
                    Dim _CustomList As XmlNodeList = _XDocument.SelectNodes(StringTable.LookupText003(), _Namespace)

                    ' Clear the collection
                    _CustomProperty._customColl.Clear()

                    ' Instantiate the XmlNode
                    For Each _CusNode As XmlNode In _CustomList
                        ' Each node needs the name attribute from LookupText004, and InnerText
                        ' joins all descendant text, so nested value elements collapse into one
                        ' string.
                        Try
                            ' Assign _PName as the value of the name attribute
                            Dim _PName As String = _CusNode.Attributes(StringTable.LookupText004()).Value
                            ' Assign _PValue as the inner text
                            Dim _PValue As String = _CusNode.InnerText
                            ' Add the custom property key and value to the custom property format
                            _CustomProperty._customColl.Add(_PName.ToLower(), _PValue)
                        Catch ex As Exception
                            ' The key is lower-cased before Add, and Dictionary.Add throws on an
                            ' existing key. Two properties named "Owner" and "owner" both map to
                            ' "owner", so the second throws and ends the loop; entries added
                            ' before it remain in the dictionary.
                            Throw New Exception(ex.Message)
                        End Try
                    Next _CusNode
                End If
            Catch ex As Exception
                ' Callers of Open see this as a plain Exception with the inner message only.
                Throw New Exception(ex.Message)
            End Try
        End Sub
    End Class
#End Region

End Class

#Region " Property Format "

    ''' <summary>
    ''' Class to define the formats of the Summary Properties
    ''' </summary>
    ''' <remarks></remarks>
    Friend Class SummaryInfo
        Implements FileSystem.IFSSummaryProperties

        ' Variable for all Summary properties
        Public _applicationName As String
        ''' <summary>
        ''' These public fields are written directly by PropertyReader and reset by reflection in
        ''' Open, so a field's type decides its default after a reset: 0, False, DateTime.MinValue
        ''' or Nothing.
        ''' </summary>
        Public _author As String
        Public _category As String
        Public _characterCount As Integer
        Public _comments As String
        Public _dateCreated As DateTime
        Public _dateLastPrinted As DateTime
        Public _dateLastSaved As DateTime
        Public _pagecount As Integer
        Public _documentSecurity As String
        Public _keywords As String
        Public _lastSavedBy As String
        Public _paragraphCount As Integer
        Public _revisionNumber As String
        Public _sharedDocument As Boolean
        Public _subject As String
        Public _template As String
        Public _thumbnail As String = Nothing
        Public _title As String
        ''' <summary>
        ''' Declared As Object; after an application entry is read it holds a boxed Integer, and
        ''' after a reset it holds Nothing.
        ''' </summary>
        Public _totalEditTime As Object
        Public _version As String
        Public _wordCount As Integer

        ''' <summary>
        ''' Each getter returns the matching field, and each setter ignores its value, so the only
        ''' writers are the reader methods and the reset in Open.
        ''' </summary>
        Public Property ApplicationName() As String Implements FileSystem.IFSSummaryProperties.ApplicationName
            Get
                Return _applicationName
            End Get
            Set(ByVal value As String)
            End Set
        End Property

        Public Property Author() As String Implements FileSystem.IFSSummaryProperties.Author
            Get
                Return _author
            End Get
            Set(ByVal value As String)
            End Set
        End Property

        Public Property CharacterCount() As Integer Implements FileSystem.IFSSummaryProperties.CharacterCount
            Get
                Return _characterCount
            End Get
            Set(ByVal value As Integer)
            End Set
        End Property

        Public Property Comments() As String Implements FileSystem.IFSSummaryProperties.Comments
            Get
                Return _comments
            End Get
            Set(ByVal value As String)
            End Set
        End Property
        ''' <summary>
        ''' The three date getters return local times, because the core reader converts the parsed
        ''' values with ToLocalTime; without a core entry they return DateTime.MinValue.
        ''' </summary>
        Public Property CreationTime() As Date Implements FileSystem.IFSSummaryProperties.CreationTime
            Get
                Return _dateCreated
            End Get
            Set(ByVal value As Date)
            End Set
        End Property

        Public Property EditTime() As Date Implements FileSystem.IFSSummaryProperties.EditTime
            Get

            End Get
            Set(ByVal value As Date)
            End Set
        End Property

        Public Property Keywords() As String Implements FileSystem.IFSSummaryProperties.Keywords
            Get
                Return _keywords
            End Get
            Set(ByVal value As String)
            End Set
        End Property

        Public Property LastAuthor() As String Implements FileSystem.IFSSummaryProperties.LastAuthor
            Get
                Return _lastSavedBy
            End Get
            Set(ByVal value As String)
            End Set
        End Property

        Public Property LastPrintedTime() As Date Implements FileSystem.IFSSummaryProperties.LastPrintedTime
            Get
                Return _dateLastPrinted
            End Get
            Set(ByVal value As Date)
            End Set
        End Property

        Public Property LastSaveTime() As Date Implements FileSystem.IFSSummaryProperties.LastSaveTime
            Get
                Return _dateLastSaved
            End Get
            Set(ByVal value As Date)
            End Set
        End Property

        Public Property PageCount() As Integer Implements FileSystem.IFSSummaryProperties.PageCount
            Get
                Return _pagecount
            End Get
            Set(ByVal value As Integer)
            End Set
        End Property

        Public Property RevisionNumber() As String Implements FileSystem.IFSSummaryProperties.RevisionNumber
            Get
                Return _revisionNumber
            End Get
            Set(ByVal value As String)
            End Set
        End Property

        ''' <summary>
        ''' Converts the String field to Integer on return; with Option Strict Off, a Nothing field
        ''' converts to 0 and non-numeric text throws an invalid cast.
        ''' </summary>
        Public Property Security() As Integer Implements FileSystem.IFSSummaryProperties.Security
            Get
                Return _documentSecurity
            End Get
            Set(ByVal value As Integer)
            End Set
        End Property

        Public Property Subject() As String Implements FileSystem.IFSSummaryProperties.Subject
            Get
                Return _subject
            End Get
            Set(ByVal value As String)
            End Set
        End Property
        Public Property Template() As String Implements FileSystem.IFSSummaryProperties.Template
            Get
                Return _template
            End Get
            Set(ByVal value As String)
            End Set
        End Property

        Public Property Thumbnail() As Object Implements FileSystem.IFSSummaryProperties.Thumbnail
            Get
                Return _thumbnail
            End Get
            Set(ByVal value As Object)
            End Set
        End Property

        Public Property Title() As String Implements FileSystem.IFSSummaryProperties.Title
            Get
                Return _title
            End Get
            Set(ByVal value As String)
            End Set
        End Property

        Public Property TotalEditingTime() As Object Implements FileSystem.IFSSummaryProperties.TotalEditingTime
            Get
                Return _totalEditTime
            End Get
            Set(ByVal value As Object)
            End Set
        End Property

        Public Property WordCount() As Integer Implements FileSystem.IFSSummaryProperties.WordCount
            Get
                Return _wordCount
            End Get
            Set(ByVal value As Integer)
            End Set
        End Property

        ''' <summary>
        ''' Enumerate The Property Dictionary elements to the Summary Information
        ''' </summary>
        ''' <returns></returns>
        Public Function SummaryEnum() As IDictionary(Of String, Object) Implements FileSystem.IFSSummaryProperties.SummaryEnum
            ' Builds a new dictionary on every call, so the result is a snapshot and later changes
            ' to it do not reach the fields. It holds exactly the fifteen entries added below;
            ' title, subject, author, comments and category are not among them.
            Try
                ' Instantiate a new Dictionary
                Dim _PropertyCollection As IDictionary(Of String, Object) = New Dictionary(Of String, Object)()

                ' Dictionary.Add throws on a duplicate key, so all fifteen StringTable keys must
                ' differ or the whole call fails and is rethrown as a plain Exception.
                _PropertyCollection.Add(StringTable.LookupText042(), _applicationName)
                _PropertyCollection.Add(StringTable.LookupText043(), _characterCount)
                _PropertyCollection.Add(StringTable.LookupText044(), _dateCreated)
                _PropertyCollection.Add(StringTable.LookupText045(), _keywords)
                _PropertyCollection.Add(StringTable.LookupText047(), _lastSavedBy)
                _PropertyCollection.Add(StringTable.LookupText048(), _dateLastPrinted)
                _PropertyCollection.Add(StringTable.LookupText049(), _dateLastSaved)
                _PropertyCollection.Add(StringTable.LookupText050(), _pagecount)
                _PropertyCollection.Add(StringTable.LookupText051(), _revisionNumber)
                _PropertyCollection.Add(StringTable.LookupText052(), _documentSecurity)
                ' This entry stores the fixed text from LookupText046 rather than a field value,
                ' so it reads the same for every document.
                _PropertyCollection.Add(StringTable.LookupText025(), StringTable.LookupText046())
                _PropertyCollection.Add(StringTable.LookupText017(), _template)
                _PropertyCollection.Add(StringTable.LookupText053(), _thumbnail)
                _PropertyCollection.Add(StringTable.LookupText054(), _totalEditTime)
                _PropertyCollection.Add(StringTable.LookupText055(), _wordCount)

                ' Value-type fields are boxed as they are added, so the dictionary keeps the
                ' values they had at the time of the call.
                Return _PropertyCollection
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function
    End Class

    ''' <summary>
    ''' Class to define the formats for the Advanced Properties
    ''' </summary>

    Friend Class AdvancedInfo
        Implements FileSystem.IFSAdvancedProperties

        ' Variables for all Advanced properties
        Public _applicationName As String
        ''' <summary>
        ''' Only some of these fields are filled by ReadAppProperties: line, paragraph, slide, note,
        ''' hidden-slide and clip counts, manager, company, characters with spaces, version, the
        ''' shared flag and the presentation format. The rest keep their reset defaults.
        ''' </summary>
        Public _author As String
        Public _byteCount As Integer = Nothing
        Public _category As String
        Public _characterCount As Integer
        Public _characterCountWithSpaces As Integer
        Public _comments As String
        Public _company As String
        Public _dateCreated As DateTime
        Public _dateLastPrinted As DateTime
        Public _dateLastSaved As DateTime
        Public _digitalSignature As String = Nothing
        Public _documentSecurity As String
        Public _hiddenSlideCount As Integer
        Public _keywords As String
        Public _lastSavedBy As String
        Public _lineCount As Integer
        Public _manager As String = Nothing
        Public _multimediaClipCount As Integer
        Public _noteCount As Integer
        Public _pageCount As Integer
        Public _paragraphCount As Integer
        Public _presentationFormat As String
        Public _revisionNumber As String
        Public _sharedDocument As Boolean
        Public _slideCount As Integer
        Public _subject As String
        Public _template As String
        Public _thumbnail As String = Nothing
        Public _title As String
        Public _totalEditTime As Object
        Public _version As String
        Public _wordCount As Integer

        ''' <summary>
        ''' _byteCount has an initializer of Nothing, which for Integer is 0, and it returns to 0
        ''' after every reset.
        ''' </summary>
        Public Property ByteCount() As Integer Implements FileSystem.IFSAdvancedProperties.ByteCount
            Get
                Return _byteCount
            End Get
            Set(ByVal value As Integer)
            End Set
        End Property

        Public Property Category() As String Implements FileSystem.IFSAdvancedProperties.Category
            Get
                Return _category
            End Get
            Set(ByVal value As String)
            End Set
        End Property

        Public Property CharacterCountWithSpaces() As Integer Implements FileSystem.IFSAdvancedProperties.CharacterCountWithSpaces
            Get
                Return _characterCountWithSpaces
            End Get
            Set(ByVal value As Integer)
            End Set
        End Property

        ''' <summary>
        ''' Returns the company text read from the application entry, or Nothing when the entry or
        ''' its element is absent.
        ''' </summary>
        Public Property Comapany() As String Implements FileSystem.IFSAdvancedProperties.Comapany
            Get
                Return _company
            End Get
            Set(ByVal value As String)
            End Set
        End Property

        ''' <summary>
        ''' Returns the hidden-slide count; it is 0 when the element is missing or its text is not a
        ''' whole number.
        ''' </summary>
        Public Property HiddenCount() As Integer Implements FileSystem.IFSAdvancedProperties.HiddenCount
            Get
                Return _hiddenSlideCount
            End Get
            Set(ByVal value As Integer)
            End Set
        End Property

        Public Property LineCount() As Integer Implements FileSystem.IFSAdvancedProperties.LineCount
            Get
                Return _lineCount
            End Get
            Set(ByVal value As Integer)
            End Set
        End Property

        Public Property LinksDirty() As Boolean Implements FileSystem.IFSAdvancedProperties.LinksDirty
            Get

            End Get
            Set(ByVal value As Boolean)
            End Set
        End Property

        Public Property Manager() As String Implements FileSystem.IFSAdvancedProperties.Manager
            Get
                Return _manager
            End Get
            Set(ByVal value As String)
            End Set
        End Property


        Public Property MultiMediaClipCount() As Integer Implements FileSystem.IFSAdvancedProperties.MultiMediaClipCount
            Get
                Return _multimediaClipCount
            End Get
            Set(ByVal value As Integer)
            End Set
        End Property

        Public Property NoteCount() As Integer Implements FileSystem.IFSAdvancedProperties.NoteCount
            Get
                Return _noteCount
            End Get
            Set(ByVal value As Integer)
            End Set
        End Property

        Public Property ParagraphCount() As Integer Implements FileSystem.IFSAdvancedProperties.ParagraphCount
            Get
                Return _paragraphCount
            End Get
            Set(ByVal value As Integer)
            End Set
        End Property

        Public Property PresentationFormat() As String Implements FileSystem.IFSAdvancedProperties.PresentationFormat
            Get
                Return _presentationFormat
            End Get
            Set(ByVal value As String)
            End Set
        End Property

        Public Property SlideCount() As Integer Implements FileSystem.IFSAdvancedProperties.SlideCount
            Get
                Return _slideCount
            End Get
            Set(ByVal value As Integer)
            End Set
        End Property

        ''' <summary>
        ''' Enumerate The Property Dictionary elements to the Advanced Information
        ''' </summary>
        ''' <returns></returns>
        Public Function AdvancedEnum() As IDictionary(Of String, Object) Implements FileSystem.IFSAdvancedProperties.AdvancedEnum
            ' Like SummaryEnum, builds a fresh thirteen-entry snapshot on each call, and any
            ' duplicate among its StringTable keys makes Add throw.
            Try
                ' Instantiate a new Dictionary
                Dim _PropertyCollection As IDictionary(Of String, Object) = New Dictionary(Of String, Object)()

                _PropertyCollection.Add(StringTable.LookupText056(), _category)
                ' LookupText037 is also the element name that ReadAppProperties matches for the
                ' presentation format, so the reader and this dictionary share one key text.
                _PropertyCollection.Add(StringTable.LookupText037(), _presentationFormat)
                _PropertyCollection.Add(StringTable.LookupText057(), _byteCount)
                _PropertyCollection.Add(StringTable.LookupText058(), _lineCount)
                _PropertyCollection.Add(StringTable.LookupText059(), _paragraphCount)
                _PropertyCollection.Add(StringTable.LookupText060(), _slideCount)
                _PropertyCollection.Add(StringTable.LookupText061(), _noteCount)
                _PropertyCollection.Add(StringTable.LookupText062(), _hiddenSlideCount)
                _PropertyCollection.Add(StringTable.LookupText063(), _multimediaClipCount)
                ' This entry holds the same fixed LookupText046 text used in SummaryEnum rather
                ' than a field value.
                _PropertyCollection.Add(StringTable.LookupText064(), StringTable.LookupText046())
                _PropertyCollection.Add(StringTable.LookupText025(), _manager)
                _PropertyCollection.Add(StringTable.LookupText026(), _company)
                _PropertyCollection.Add(StringTable.LookupText065(), _characterCountWithSpaces)
                Return _PropertyCollection
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try

        End Function
    End Class

    ''' <summary>
    ''' Class to define the formats for the Custom Properties
    ''' </summary>
    ''' <remarks></remarks>
    Friend Class CustomInfo
        Implements FileSystem.IFSCustomProperties

        ''' <summary>
        ''' Declare collection for custom properties
        ''' </summary>
        Public _customColl As Dictionary(Of String, Object) = New Dictionary(Of String, Object)()

        Public Sub Add(ByVal PropName As String, ByVal Value As String) Implements FileSystem.IFSCustomProperties.Add
        End Sub

        ''' <summary>
        ''' Counts the distinct lower-cased names collected by the last successful custom read; it
        ''' is 0 after Open when the package has no custom entry.
        ''' </summary>
        Public ReadOnly Property Count() As Integer Implements FileSystem.IFSCustomProperties.Count
            Get
                Return _customColl.Count
            End Get
        End Property

        ''' <summary>
        ''' Returns the live dictionary rather than a copy, so changes made by a caller show up in
        ''' Count and are wiped by the next Open. Keys are lower-case, so lookups must use
        ''' lower-case names.
        ''' </summary>
        Public ReadOnly Property GetItem() As System.Collections.Generic.IDictionary(Of String, Object) Implements FileSystem.IFSCustomProperties.GetItem
            Get
                Return _customColl
            End Get
        End Property
    End Class
#End Region

End Namespace
