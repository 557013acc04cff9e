Namespace FileSystem

''' <summary>
''' The summary information of a file (title, author, counts, dates) as the property readers
''' fill it.
''' </summary>
Public Interface IFSSummaryProperties
    Property Title() As String
    Property Subject() As String
    Property Author() As String
    Property Keywords() As String
    Property Comments() As String
    Property Template() As String
    Property LastAuthor() As String
    Property RevisionNumber() As String
    Property ApplicationName() As String
    Property TotalEditingTime() As Object
    Property EditTime() As Date
    Property LastPrintedTime() As Date
    Property CreationTime() As Date
    Property LastSaveTime() As Date
    Property PageCount() As Integer
    Property WordCount() As Integer
    Property CharacterCount() As Integer
    Property Thumbnail() As Object
    Property Security() As Integer
    Function SummaryEnum() As IDictionary(Of String, Object)
End Interface

''' <summary>
''' The document summary information of a file (category, company, line and slide counts).
''' </summary>
Public Interface IFSAdvancedProperties
    Property Category() As String
    Property PresentationFormat() As String
    Property ByteCount() As Integer
    Property LineCount() As Integer
    Property ParagraphCount() As Integer
    Property SlideCount() As Integer
    Property NoteCount() As Integer
    Property HiddenCount() As Integer
    Property MultiMediaClipCount() As Integer
    Property Manager() As String
    Property Comapany() As String
    Property LinksDirty() As Boolean
    Property CharacterCountWithSpaces() As Integer
    Function AdvancedEnum() As IDictionary(Of String, Object)
End Interface

''' <summary>
''' The user-defined properties of a file, keyed by lower-case name.
''' </summary>
Public Interface IFSCustomProperties
    Sub Add(ByVal PropName As String, ByVal Value As String)
    ReadOnly Property Count() As Integer
    ReadOnly Property GetItem() As IDictionary(Of String, Object)
End Interface

End Namespace
