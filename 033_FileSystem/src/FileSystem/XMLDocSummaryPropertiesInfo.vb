' Reads document properties from a zip-packaged Office Open XML file into three in-memory property
' objects and exposes them through the summary, advanced and custom property interfaces. Open
' stores the path and hands the outer object to a nested OpenXmlPropertyReader. That reader opens
' the package and extracts the app, core and custom parts, in that order, into memory streams. It
' walks each part with an XmlTextReader and writes straight into the public fields of the summary,
' advanced and custom objects. The three property objects are created once per instance and filled
' in place, so the getters return whatever the last Open wrote. Every layer catches exceptions and
' rethrows a plain Exception carrying only the message, so callers cannot tell failure kinds apart
' by type.
Imports Pelvera.Windows.Parser
Imports System.Xml
Imports System.Runtime.InteropServices
Imports System.IO

Namespace FileSystem
''' <summary>
''' Owns the three property objects that the nested reader fills; the reader reaches this class's
''' private fields directly, which a nested class is allowed to do.
''' </summary>
Friend Class XMLDocSummaryPropertiesInfo
    Implements IXmlDocSummaryProperties
    ''' <summary>
    ''' Created once in the constructor and never replaced; the reader mutates these same instances,
    ''' so a reference obtained from a getter before Open still sees the values loaded afterwards.
    ''' </summary>
    Private _summaryProperties As FSXMLSummaryProperties
    Private _advancedProperties As FSXMLAdvancedProperties
    Private _customProperties As FSXMLCustomProperties
    ''' <summary>
    ''' Set by Open and cleared by Close; the property objects keep their values after Close because
    ''' only this reference is dropped.
    ''' </summary>
    Private _propertyReader As OpenXmlPropertyReader
    ''' <summary>
    ''' Becomes True only when the package contains the app or core part; a zip holding only the
    ''' custom part, or a file that is not a zip, leaves it False.
    ''' </summary>
    Private _isOpenXmlFile As Boolean
    ''' <summary>
    ''' Must be assigned before OpenXmlPropertyReader.Set runs, because Set copies the path at that
    ''' moment rather than reading it later.
    ''' </summary>
    Private _openXmlFileAbsolutePath As String
    Public Sub New()
        _summaryProperties = New FSXMLSummaryProperties()
        _advancedProperties = New FSXMLAdvancedProperties()
        _customProperties = New FSXMLCustomProperties()
        _propertyReader = Nothing
        _isOpenXmlFile = False
        _openXmlFileAbsolutePath = String.Empty
    End Sub
    ''' <summary>
    ''' Drops the reader only; the summary, advanced and custom objects keep the values loaded by
    ''' the last Open.
    ''' </summary>
    Public Sub Close(ByVal SaveBeforeClose As Boolean) Implements IXmlDocSummaryProperties.Close
        _propertyReader = Nothing
    End Sub


    ''' <summary>
    ''' Returns the Boolean flag converted to its string form, so callers receive "True" or "False"
    ''' rather than a Boolean.
    ''' </summary>
    Public Property IsOleFile() As String Implements IXmlDocSummaryProperties.IsOleFile
        Get
            Return _isOpenXmlFile
        End Get
        Set(ByVal value As String)
        End Set
    End Property
    ''' <summary>
    ''' The path is stored first because Set reads it; the reader is then bound to this instance and
    ''' ReadProperties fills the property objects. A path that is not a zip returns without error
    ''' and changes nothing. A second Open on the same instance overwrites only the fields whose
    ''' elements appear in the new file, while custom properties are cleared and refilled.
    ''' </summary>
    Public Sub Open(ByVal sFileName As String, ByVal _ReadOnly As Boolean) Implements IXmlDocSummaryProperties.Open
        _openXmlFileAbsolutePath = sFileName
        Try
            _propertyReader = New OpenXmlPropertyReader()
            _propertyReader.[Set](Me)
            _propertyReader.ReadProperties()
        Catch e As Exception
            ' Rewrapping keeps only the message; the original exception type, inner exception and
            ' stack trace do not reach the caller.
            Throw New Exception(e.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Returns the same advanced object on every call, so changes made by a later Open show through
    ''' a reference taken earlier.
    ''' </summary>
    Public Property AdvancedProperties() As IFSAdvancedProperties Implements IXmlDocSummaryProperties.AdvancedProperties
        Get
            Return _advancedProperties
        End Get
        Set(ByVal value As IFSAdvancedProperties)
        End Set
    End Property
    Public Property CustomProperties() As IFSCustomProperties Implements IXmlDocSummaryProperties.CustomProperties
        Get
            Return _customProperties
        End Get
        Set(ByVal value As IFSCustomProperties)
        End Set
    End Property
    Public Property SummaryProperties() As IFSSummaryProperties Implements IXmlDocSummaryProperties.SummaryProperties
        Get
            Return _summaryProperties
        End Get
        Set(ByVal value As IFSSummaryProperties)

        End Set
    End Property

    ''' <summary>
    ''' Extracts the property parts from a package and parses them into its bound store; Set must
    ''' run before ReadProperties, since both the path and the target objects come from the store.
    ''' </summary>
    Public Class OpenXmlPropertyReader
        Private _propertyStore As XMLDocSummaryPropertiesInfo
        Private _packagePath As String
        Public Sub New()
            _propertyStore = Nothing
            _packagePath = String.Empty
        End Sub
        ''' <summary>
        ''' Captures the store's path at call time; changing the store's path afterwards does not
        ''' affect this reader.
        ''' </summary>
        Public Sub [Set](ByVal propertyStore As XMLDocSummaryPropertiesInfo)
            _propertyStore = propertyStore
            _packagePath = _propertyStore._openXmlFileAbsolutePath
        End Sub
        ''' <summary>
        ''' Checks the zip signature first, so any other file leaves every property untouched. The
        ''' app, core and custom parts are read in that order, each into its own memory stream. An
        ''' absent part is skipped, but an exception in one part stops the parts after it, and
        ''' fields already written stay written.
        ''' </summary>
        Public Sub ReadProperties()
            Dim _zipFile As ZipFile = Nothing
            Try
                If ZipFile.IsZipFile(_packagePath) Then
                    ' Opened read-only and disposed in the Finally below whether parsing succeeds
                    ' or throws.
                    Dim fs As New FileStream(_packagePath, FileMode.Open, FileAccess.Read)
                    Try
                        _zipFile = ZipFile.ReadZipFile(DirectCast(fs, Stream))
                        If _zipFile IsNot Nothing Then
                            Dim entry As ZipEntry = Nothing

                            ' The first three resource strings are the exact entry paths looked up
                            ' in the package; EntryFileNames.Contains needs an exact match, so a
                            ' differently cased or slashed path would be treated as absent.
                            Dim Apppath As String = My.Resources.RarelyChangedLiteralsXML_App
                            Dim Corepath As String = My.Resources.RarelyChangedLiteralsXML_Core
                            Dim Custompath As String = My.Resources.RarelyChangedLiteralsXML_Custom
                            Dim kepCore As String = My.Resources.RarelyChangedLiteralsXML_CoreCategory
                            Dim openCustomCompany As String = My.Resources.RarelyChangedLiteralsXML_CustomCompany
                            Dim openCustomManager As String = My.Resources.RarelyChangedLiteralsXML_CustomManager
                            Dim codepage As String = My.Resources.RarelyChangedLiteralsXML_CodePage
                            Dim openPresentationTarget As String = My.Resources.RarelyChangedLiteralsXML_CoreCategory

                            Try
                                If _zipFile.EntryFileNames.Contains(Apppath) Then
                                    entry = _zipFile(Apppath)
                                    If entry IsNot Nothing Then
                                        Dim appStream As New MemoryStream()
                                        ' Extraction leaves the stream positioned at its end, so
                                        ' the position must be rewound to zero before parsing;
                                        ' without that the XML reader would start past all
                                        ' content.
                                        entry.Extract(DirectCast(appStream, Stream))
                                        appStream.Position = 0
                                        ' The flag is set before parsing, so a package whose app
                                        ' part is malformed still ends up flagged as Open XML even
                                        ' though the read then throws.
                                        _propertyStore._isOpenXmlFile = True
                                        ReadAppProperties(DirectCast(appStream, Stream))
                                        entry = Nothing
                                    End If
                                End If
                            Catch ex As Exception
                                Throw New Exception(ex.Message)
                            End Try

                            Try
                                If _zipFile.EntryFileNames.Contains(Corepath) Then
                                    entry = _zipFile(Corepath)
                                    If entry IsNot Nothing Then
                                        Dim coreStream As New MemoryStream()
                                        entry.Extract(DirectCast(coreStream, Stream))
                                        coreStream.Position = 0

                                        _propertyStore._isOpenXmlFile = True
                                        ReadCoreProperties(DirectCast(coreStream, Stream))
                                        entry = Nothing
                                    End If
                                End If
                            Catch ex As Exception
                                Throw New Exception(ex.Message)
                            End Try
                            Try
                                ' Unlike the app and core branches, finding this part does not set
                                ' the Open XML flag.
                                If _zipFile.EntryFileNames.Contains(Custompath) Then
                                    entry = _zipFile(Custompath)
                                    If entry IsNot Nothing Then
                                        Dim customStream As New MemoryStream()
                                        entry.Extract(DirectCast(customStream, Stream))
                                        customStream.Position = 0
                                        ReadCustomProperties(customStream)
                                        entry = Nothing
                                    End If
                                End If
                            Catch ex As Exception
                                Throw New Exception(ex.Message)
                            End Try
                        End If
                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    Finally
                        ' Releases the file handle on every path through the block, including
                        ' after any rethrow.
                        fs.Dispose()
                    End Try
                End If
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Scans every node in document order and compares the reader's Name, which includes any
        ''' namespace prefix, with resource strings; on a match it reads the element's text into the
        ''' summary or advanced object. Numeric fields go through Integer.TryParse, so "12" stores
        ''' 12, while "abc" or an empty element stores 0 and replaces any earlier value. Unlisted
        ''' elements are ignored, and a name that appears twice keeps its last value.
        ''' </summary>
        Public Sub ReadAppProperties(ByVal appStream As Stream)
            Try
                Dim xmlrds = New XmlTextReader(appStream)
                ' With no resolver the reader will not fetch external DTDs or entities referenced
                ' by the part.
                xmlrds.XmlResolver = Nothing
                Dim advancedProps As FSXMLAdvancedProperties = _propertyStore._advancedProperties
                Dim SummaryProps As FSXMLSummaryProperties = _propertyStore._summaryProperties

                While xmlrds.Read()
                    Dim nodeName As String = xmlrds.Name
                    If nodeName = My.Resources.RarelyChangedLiteralsXML_ApplicationName Then
                        SummaryProps._applicationName = xmlrds.ReadString()
                    ElseIf nodeName = My.Resources.RarelyChangedLiteralsXML_Template Then
                        SummaryProps._template = xmlrds.ReadString()
                    ElseIf nodeName = My.Resources.RarelyChangedLiteralsXML_TotalEditTime Then
                        Dim value As String = xmlrds.ReadString()
                        ' _totalEditTime is an Object, so VB passes it copy-in/copy-out; after the
                        ' call it holds a boxed Integer, 0 when the text does not parse.
                        Integer.TryParse(value, SummaryProps._totalEditTime)
                    ElseIf nodeName = My.Resources.RarelyChangedLiteralsXML_Pages Then
                        Integer.TryParse(xmlrds.ReadString(), SummaryProps._pagecount)
                    ElseIf nodeName = My.Resources.RarelyChangedLiteralsXML_Words Then
                        Integer.TryParse(xmlrds.ReadString(), SummaryProps._wordCount)
                    ElseIf nodeName = My.Resources.RarelyChangedLiteralsXML_Characters Then
                        Integer.TryParse(xmlrds.ReadString(), SummaryProps._characterCount)
                    ElseIf nodeName = My.Resources.RarelyChangedLiteralsXML_DocSecurity Then
                        Dim value As String = xmlrds.ReadString()
                        ' _documentSecurity is a String, so the parsed Integer is copied back as
                        ' text, for example "3" for "3" and "0" for unparsable input; the Security
                        ' getter converts it back to Integer.
                        Integer.TryParse(value, SummaryProps._documentSecurity)
                    ElseIf nodeName = My.Resources.RarelyChangedLiteralsXML_Lines Then
                        Integer.TryParse(xmlrds.ReadString(), advancedProps._lineCount)
                    ElseIf nodeName = My.Resources.RarelyChangedLiteralsXML_Paragraph Then
                        Integer.TryParse(xmlrds.ReadString(), advancedProps._paragraphCount)
                    ElseIf nodeName = My.Resources.RarelyChangedLiteralsXML_Manager Then
                        advancedProps._manager = xmlrds.ReadString()
                    ElseIf nodeName = My.Resources.RarelyChangedLiteralsXML_Compnay Then
                        advancedProps._company = xmlrds.ReadString()
                    ElseIf nodeName = My.Resources.RarelyChangedLiteralsXML_CharactersWithSpaces Then
                        Integer.TryParse(xmlrds.ReadString(), advancedProps._characterCountWithSpaces)
                    ElseIf nodeName = My.Resources.RarelyChangedLiteralsXML_AppVersion Then
                        advancedProps._version = xmlrds.ReadString()
                    ElseIf nodeName = My.Resources.RarelyChangedLiteralsXML_SharedDoc Then
                        ' Boolean.TryParse accepts only "true" or "false" in any letter case; text
                        ' such as "1" fails and stores False.
                        Boolean.TryParse(xmlrds.ReadString(), advancedProps._sharedDocument)
                    ElseIf nodeName = My.Resources.RarelyChangedLiteralsXML_PresentationTarget Then
                        advancedProps._presentationFormat = xmlrds.ReadString()
                    ElseIf nodeName = My.Resources.RarelyChangedLiteralsXML_SlideCount Then
                        Integer.TryParse(xmlrds.ReadString(), advancedProps._slideCount)
                    ElseIf nodeName = My.Resources.RarelyChangedLiteralsXML_NoteCount Then
                        Integer.TryParse(xmlrds.ReadString(), advancedProps._noteCount)
                    ElseIf nodeName = My.Resources.RarelyChangedLiteralsXML_HiddenSlideCount Then
                        Integer.TryParse(xmlrds.ReadString(), advancedProps._hiddenSlideCount)
                    ElseIf nodeName = My.Resources.RarelyChangedLiteralsXML_MultimediaClipsCount Then
                        Integer.TryParse(xmlrds.ReadString(), advancedProps._multimediaClipCount)
                    End If
                End While
            Catch e As Exception
                Throw New Exception(e.Message)
            End Try
        End Sub
        ''' <summary>
        ''' Works like ReadAppProperties over the core part: text elements fill the summary object,
        ''' the category fills the advanced object, and the three timestamps are parsed and
        ''' converted to local time.
        ''' </summary>
        Public Sub ReadCoreProperties(ByVal coreStream As Stream)
            Try
                Dim xmlrds As New XmlTextReader(coreStream)
                xmlrds.XmlResolver = Nothing
                Dim advancedProps As FSXMLAdvancedProperties = _propertyStore._advancedProperties
                Dim SummaryProps As FSXMLSummaryProperties = _propertyStore._summaryProperties
                ' Only a starting value; each date branch overwrites it before it is stored.
                Dim dateValue As DateTime = DateTime.UtcNow
                While xmlrds.Read()
                    Dim nodeName As String = xmlrds.Name
                    If nodeName = My.Resources.RarelyChangedLiteralsXML_title Then
                        SummaryProps._title = xmlrds.ReadString()
                    ElseIf nodeName = My.Resources.RarelyChangedLiteralsXML_subject Then
                        SummaryProps._subject = xmlrds.ReadString()
                    ElseIf nodeName = My.Resources.RarelyChangedLiteralsXML_author Then
                        SummaryProps._author = xmlrds.ReadString()
                    ElseIf nodeName = My.Resources.RarelyChangedLiteralsXML_keywords Then
                        SummaryProps._keywords = xmlrds.ReadString()
                    ElseIf nodeName = My.Resources.RarelyChangedLiteralsXML_description Then
                        SummaryProps._comments = xmlrds.ReadString()
                    ElseIf nodeName = My.Resources.RarelyChangedLiteralsXML_lastAuthor Then
                        SummaryProps._lastSavedBy = xmlrds.ReadString()
                    ElseIf nodeName = My.Resources.RarelyChangedLiteralsXML_revision Then
                        SummaryProps._revisionNumber = xmlrds.ReadString()
                    ElseIf nodeName = My.Resources.RarelyChangedLiteralsXML_created Then
                        ' Assigning a String to DateTime uses VB's runtime conversion, which
                        ' follows the current culture; text it cannot parse throws
                        ' InvalidCastException, and the Catch below rewraps it, ending the read of
                        ' this part.
                        dateValue = xmlrds.ReadString()
                        ' ToLocalTime treats a value whose Kind is Unspecified or Utc as UTC and
                        ' leaves a Local value unchanged, so the stored time is always local.
                        SummaryProps._dateCreated = dateValue.ToLocalTime()
                    ElseIf nodeName = My.Resources.RarelyChangedLiteralsXML_modified Then
                        dateValue = xmlrds.ReadString()
                        SummaryProps._dateLastSaved = dateValue.ToLocalTime()
                    ElseIf nodeName = My.Resources.RarelyChangedLiteralsXML_lastPrinted Then
                        dateValue = xmlrds.ReadString()
                        SummaryProps._dateLastPrinted = dateValue.ToLocalTime()
                    ElseIf nodeName = My.Resources.RarelyChangedLiteralsXML_Category Then
                        ' Category from the core part goes to the advanced object, not the summary
                        ' object, which has a field of the same name.
                        advancedProps._category = xmlrds.ReadString()
                    End If
                End While
            Catch e As Exception
                Throw New Exception(e.Message)
            End Try
        End Sub
        ''' <summary>
        ''' Loads the whole custom part into an XmlDocument, binds a resource prefix to the root
        ''' element's default namespace, and selects property nodes with an XPath from resources.
        ''' Each node's name attribute, lowercased, becomes the key and its inner text the value, so
        ''' every value is stored as a string. A Nothing stream skips everything, including the
        ''' clear.
        ''' </summary>
        Private Sub ReadCustomProperties(ByRef customStream As Stream)
            Try
                If customStream IsNot Nothing Then
                    Dim xmlrds As New XmlTextReader(customStream)
                    xmlrds.XmlResolver = Nothing
                    Dim customProps As FSXMLCustomProperties = _propertyStore._customProperties
                    Dim xmlDoc As XmlDocument = Nothing
                    Dim nodeList As XmlNodeList
                    Dim namespaceManager As XmlNamespaceManager = Nothing
                    xmlDoc = New XmlDocument()
                    xmlDoc.Load(xmlrds)
                    namespaceManager = New XmlNamespaceManager(xmlrds.NameTable)
                    ' The root must carry an xmlns attribute, otherwise the lookup yields Nothing
                    ' and reading Value throws. A registered prefix is needed because XPath cannot
                    ' match elements in a default namespace without one.
                    namespaceManager.AddNamespace(My.Resources.RarelyChangedLiteralsXML_cp, xmlDoc.DocumentElement.Attributes(My.Resources.RarelyChangedLiteralsXML_xmlns).Value)
                    nodeList = xmlDoc.SelectNodes(My.Resources.RarelyChangedLiteralsXML_BStoredProperty, namespaceManager)
                    ' Clearing here means the dictionary holds only this package's properties,
                    ' unlike the summary and advanced fields, which keep values from an earlier
                    ' file.
                    customProps._customColl.Clear()
                    For Each nodelParam As XmlNode In nodeList
                        Try
                            Dim propName As [String] = nodelParam.Attributes(My.Resources.RarelyChangedLiteralsXML_name).Value
                            Dim Value As String = nodelParam.InnerText
                            ' Keys are stored lowercased, so callers must look them up in
                            ' lowercase. Names that differ only in case, such as "Client" and
                            ' "client", produce the same key; the second Add throws
                            ' ArgumentException, which stops the loop while the entries already
                            ' added remain.
                            customProps._customColl.Add(propName.ToLower(), Value)
                        Catch e As Exception
                            Throw New Exception(e.Message)
                        End Try
                    Next
                End If
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Sub
    End Class
End Class
''' <summary>
''' Summary Property details.
''' </summary>
Friend Class FSXMLSummaryProperties
    Implements IFSSummaryProperties
    ''' <summary>
    ''' These public fields are written directly by OpenXmlPropertyReader; the properties below only
    ''' read them, and a field whose element never appeared keeps its type's default.
    ''' </summary>
    Public _applicationName As String
    Public _author As String
    Public _category As String
    Public _characterCount As Integer
    Public _comments As String
    Public _dateCreated As DateTime
    Public _dateLastPrinted As DateTime
    Public _dateLastSaved As DateTime
    Public _pagecount As Integer
    ''' <summary>
    ''' Holds the security level as text, written back from Integer.TryParse; while it is still
    ''' Nothing the Security getter converts it to 0.
    ''' </summary>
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
    ''' Declared as Object; after a read it holds the boxed Integer copied back from
    ''' Integer.TryParse, and Nothing before any total-time element is seen.
    ''' </summary>
    Public _totalEditTime As Object
    Public _version As String
    Public _wordCount As Integer

    Public Property ApplicationName() As String Implements IFSSummaryProperties.ApplicationName
        Get
            Return _applicationName
        End Get
        Set(ByVal value As String)
        End Set
    End Property
    Public Property Author() As String Implements IFSSummaryProperties.Author
        Get
            Return _author
        End Get
        Set(ByVal value As String)
        End Set
    End Property
    Public Property CharacterCount() As Integer Implements IFSSummaryProperties.CharacterCount
        Get
            Return _characterCount
        End Get
        Set(ByVal value As Integer)
        End Set
    End Property
    Public Property Comments() As String Implements IFSSummaryProperties.Comments
        Get
            Return _comments
        End Get
        Set(ByVal value As String)
        End Set
    End Property
    ''' <summary>
    ''' Returns DateTime.MinValue until a read assigns the creation time.
    ''' </summary>
    Public Property CreationTime() As DateTime Implements IFSSummaryProperties.CreationTime
        Get
            Return _dateCreated
        End Get
        Set(ByVal value As DateTime)
        End Set
    End Property
    Public Property EditTime() As DateTime Implements IFSSummaryProperties.EditTime
        Get
        End Get
        Set(ByVal value As DateTime)
        End Set
    End Property
    Public Property Keywords() As String Implements IFSSummaryProperties.Keywords
        Get
            Return _keywords
        End Get
        Set(ByVal value As String)
        End Set
    End Property
    Public Property LastAuthor() As String Implements IFSSummaryProperties.LastAuthor
        Get
            Return _lastSavedBy
        End Get
        Set(ByVal value As String)
        End Set
    End Property
    Public Property LastPrintedTime() As DateTime Implements IFSSummaryProperties.LastPrintedTime
        Get
            Return _dateLastPrinted
        End Get
        Set(ByVal value As DateTime)
        End Set
    End Property
    Public Property LastSaveTime() As DateTime Implements IFSSummaryProperties.LastSaveTime
        Get
            Return _dateLastSaved
        End Get
        Set(ByVal value As DateTime)
        End Set
    End Property
    Public Property PageCount() As Integer Implements IFSSummaryProperties.PageCount
        Get
            Return _pagecount
        End Get
        Set(ByVal value As Integer)
        End Set
    End Property
    Public Property RevisionNumber() As String Implements IFSSummaryProperties.RevisionNumber
        Get
            Return _revisionNumber
        End Get
        Set(ByVal value As String)
        End Set
    End Property
    ''' <summary>
    ''' Converts the string field to Integer on every read; "5" returns 5.
    ''' </summary>
    Public Property Security() As Integer Implements IFSSummaryProperties.Security
        Get
            Return _documentSecurity
        End Get
        Set(ByVal value As Integer)
        End Set
    End Property
    Public Property Subject() As String Implements IFSSummaryProperties.Subject
        Get
            Return _subject
        End Get
        Set(ByVal value As String)
        End Set
    End Property
    Public Property Template() As String Implements IFSSummaryProperties.Template
        Get
            Return _template
        End Get
        Set(ByVal value As String)
        End Set
    End Property
    Public Property Thumbnail() As Object Implements IFSSummaryProperties.Thumbnail
        Get
            Return _thumbnail
        End Get
        Set(ByVal value As Object)
        End Set
    End Property
    Public Property Title() As String Implements IFSSummaryProperties.Title
        Get
            Return _title
        End Get
        Set(ByVal value As String)
        End Set
    End Property
    Public Property TotalEditingTime() As Object Implements IFSSummaryProperties.TotalEditingTime
        Get
            Return _totalEditTime
        End Get
        Set(ByVal value As Object)
        End Set
    End Property
    Public Property WordCount() As Integer Implements IFSSummaryProperties.WordCount
        Get
            Return _wordCount
        End Get
        Set(ByVal value As Integer)
        End Set
    End Property
    ''' <summary>
    ''' Builds a new dictionary from the current field values on each call, so it is a snapshot that
    ''' later reads do not change. Counts and dates are boxed as Integer and DateTime, and the total
    ''' edit time is whatever Object the field holds. Dictionary.Add throws if two resource keys are
    ''' equal, which surfaces here as a plain Exception.
    ''' </summary>
    Public Function SummaryEnum() As IDictionary(Of String, Object) Implements IFSSummaryProperties.SummaryEnum
        Try
            Dim kepsumm = New Dictionary(Of String, Object)
            kepsumm.Add(My.Resources.SummInfoAppName, _applicationName)
            kepsumm.Add(My.Resources.SummInfoCharCount, _characterCount)
            kepsumm.Add(My.Resources.SummInfoCreatedBy, _dateCreated)
            kepsumm.Add(My.Resources.SummInfoKeywords, _keywords)
            kepsumm.Add(My.Resources.SummInfoLastAuth, _lastSavedBy)
            kepsumm.Add(My.Resources.SummInfoLastPrintDate, _dateLastPrinted)
            kepsumm.Add(My.Resources.SummInfolastSaveDate, _dateLastSaved)
            kepsumm.Add(My.Resources.SummInfoNumPages, _pagecount)
            kepsumm.Add(My.Resources.SummInfoReviNum, _revisionNumber)
            kepsumm.Add(My.Resources.SummInfoSecu, _documentSecurity)
            ' The manager entry here is always an empty string; the value read from the app part
            ' is kept in the advanced object.
            kepsumm.Add(My.Resources.RarelyChangedLiteralsXML_Manager, "")
            kepsumm.Add(My.Resources.RarelyChangedLiteralsXML_Template, _template)
            kepsumm.Add(My.Resources.SummInfoThumbn, _thumbnail)
            kepsumm.Add(My.Resources.SummInfoTotalEditi, _totalEditTime)
            kepsumm.Add(My.Resources.SummInfoTotalEditiNumWord, _wordCount)
            Return kepsumm
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function
End Class
''' <summary>
''' AdvancedProperty Details
''' </summary>
Friend Class FSXMLAdvancedProperties
    Implements IFSAdvancedProperties
    ''' <summary>
    ''' Filled by OpenXmlPropertyReader through direct field writes; the properties below expose
    ''' part of them.
    ''' </summary>
    Public _applicationName As String
    Public _author As String
    ''' <summary>
    ''' Starts at 0 and stays there unless something assigns the field.
    ''' </summary>
    Public _byteCount As Integer = 0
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
    ''' <summary>
    ''' Stays Nothing when the app part has no manager element, so callers must allow a null
    ''' manager.
    ''' </summary>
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
    Public Property ByteCount() As Integer Implements IFSAdvancedProperties.ByteCount
        Get
            Return _byteCount
        End Get
        Set(ByVal value As Integer)
        End Set
    End Property
    Public Property Category() As String Implements IFSAdvancedProperties.Category
        Get
            Return _category
        End Get
        Set(ByVal value As String)
        End Set
    End Property
    Public Property CharacterCountWithSpaces() As Integer Implements IFSAdvancedProperties.CharacterCountWithSpaces
        Get
            Return _characterCountWithSpaces
        End Get
        Set(ByVal value As Integer)
        End Set
    End Property

    ''' <summary>
    ''' The property name must match the interface member exactly, so renaming it means changing
    ''' IFSAdvancedProperties as well.
    ''' </summary>
    Public Property Comapany() As String Implements IFSAdvancedProperties.Comapany
        Get
            Return _company
        End Get
        Set(ByVal value As String)

        End Set
    End Property
    ''' <summary>
    ''' Returns the hidden slide count read from the app part, 0 when it is absent or unparsable.
    ''' </summary>
    Public Property HiddenCount() As Integer Implements IFSAdvancedProperties.HiddenCount
        Get
            Return _hiddenSlideCount
        End Get
        Set(ByVal value As Integer)

        End Set
    End Property
    Public Property LineCount() As Integer Implements IFSAdvancedProperties.LineCount
        Get
            Return _lineCount
        End Get
        Set(ByVal value As Integer)
        End Set
    End Property
    Public Property LinksDirty() As Boolean Implements IFSAdvancedProperties.LinksDirty
        Get
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property
    Public Property Manager() As String Implements IFSAdvancedProperties.Manager
        Get
            Return _manager
        End Get
        Set(ByVal value As String)
        End Set
    End Property
    Public Property MultiMediaClipCount() As Integer Implements IFSAdvancedProperties.MultiMediaClipCount
        Get
            Return _multimediaClipCount
        End Get
        Set(ByVal value As Integer)
        End Set
    End Property
    Public Property NoteCount() As Integer Implements IFSAdvancedProperties.NoteCount
        Get
            Return _noteCount
        End Get
        Set(ByVal value As Integer)
        End Set
    End Property
    Public Property ParagraphCount() As Integer Implements IFSAdvancedProperties.ParagraphCount
        Get
            Return _paragraphCount
        End Get
        Set(ByVal value As Integer)
        End Set
    End Property
    Public Property PresentationFormat() As String Implements IFSAdvancedProperties.PresentationFormat
        Get
            Return _presentationFormat
        End Get
        Set(ByVal value As String)

        End Set
    End Property
    Public Property SlideCount() As Integer Implements IFSAdvancedProperties.SlideCount
        Get
            Return _slideCount
        End Get
        Set(ByVal value As Integer)
        End Set
    End Property
    ''' <summary>
    ''' Builds a fresh snapshot dictionary from the current fields, keyed by resource strings, with
    ''' counts boxed as Integer and text values possibly Nothing.
    ''' </summary>
    Public Function AdvancedEnum() As IDictionary(Of String, Object) Implements IFSAdvancedProperties.AdvancedEnum
        Try
            Dim advancedColl As IDictionary(Of String, Object) = New Dictionary(Of String, Object)()
            advancedColl.Add(My.Resources.AdProCat, _category)
            ' The presentation format read from the app part is stored under this key.
            advancedColl.Add(My.Resources.RarelyChangedLiteralsXML_PresentationTarget, _presentationFormat)
            advancedColl.Add(My.Resources.AdPropNumOfByte, _byteCount)
            advancedColl.Add(My.Resources.AdPropNumOfLine, _lineCount)
            advancedColl.Add(My.Resources.AdPropNumOfParagraph, _paragraphCount)
            advancedColl.Add(My.Resources.AdPropNumOfSlide, _slideCount)
            advancedColl.Add(My.Resources.AdPropNumOfNote, _noteCount)
            advancedColl.Add(My.Resources.AdPropNumOfHid, _hiddenSlideCount)
            advancedColl.Add(My.Resources.AdpropNumOfMultimediclip, _multimediaClipCount)
            ' This entry is always an empty string; the presentation format value is the one
            ' stored under the key above.
            advancedColl.Add(My.Resources.AdPropPresTarg, "")
            advancedColl.Add(My.Resources.RarelyChangedLiteralsXML_Manager, _manager)
            advancedColl.Add(My.Resources.RarelyChangedLiteralsXML_Compnay, _company)
            advancedColl.Add(My.Resources.AdPropNumOfCharSpace, _characterCountWithSpaces)
            Return advancedColl
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function
End Class
''' <summary>
''' Wraps the dictionary filled by ReadCustomProperties, with lowercased property names as keys and
''' element text as values.
''' </summary>
Friend Class FSXMLCustomProperties
    Implements IFSCustomProperties
    Public _customColl As New Dictionary(Of String, Object)
    Public Sub Add(ByVal PropName As String, ByVal Value As String) Implements IFSCustomProperties.Add
    End Sub
    Public ReadOnly Property Count() As Integer Implements IFSCustomProperties.Count
        Get
            ' Reflects only the properties loaded by the last successful or partial custom read,
            ' because the read clears the dictionary first.
            Return _customColl.Count
        End Get
    End Property
    ''' <summary>
    ''' Returns the live dictionary rather than a copy, so a caller's changes alter the store, and a
    ''' later Open clears the dictionary the caller is holding.
    ''' </summary>
    Public ReadOnly Property GetItem() As IDictionary(Of String, Object) Implements IFSCustomProperties.GetItem
        Get
            Return _customColl
        End Get
    End Property
End Class
''' <summary>
''' Call Open with a file path, read the property objects, then call Close;
''' XMLDocSummaryPropertiesInfo implements this by filling all three objects during Open.
''' </summary>
Friend Interface IXmlDocSummaryProperties
    Property CustomProperties() As IFSCustomProperties
    Property IsOleFile() As String
    Property SummaryProperties() As IFSSummaryProperties
    Property AdvancedProperties() As IFSAdvancedProperties
    Sub Close(ByVal SaveBeforeClose As Boolean)

    Sub Open(ByVal sFileName As String, ByVal _ReadOnly As Boolean)

End Interface

End Namespace
