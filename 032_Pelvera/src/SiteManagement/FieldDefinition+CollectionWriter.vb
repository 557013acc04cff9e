' Builds and queries an on-disk cache of one field's values across a list's items, kept in a
' folder named by the list ID and field ID inside the output root. It keeps three kinds of file.
' Page files receive one XML item element per collected item. An index file has lines for the
' column names and one line per page file. A list file has a DOCTYPE naming the index file and a
' root holding one entity reference per page. Initialize, and later ResetOutputFolder, build the
' paths, open the first page, then write the index and list files in that order. The nested
' CollectCallbackHandler then appends items through OnCollect, moving to a new page after 50000
' items, and both lookups read the list file back with DTD processing enabled; the writer and its
' handler share the paging counters, the open writers and the collection status fields.
Imports System.Xml
Imports System.Xml.XPath
Imports System.IO
Imports System.Text
Imports App.SharePointSync
Imports SharePointDefinition
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.Text
Imports Pelvera.SharePoint.Remoting.RequestManagement

Namespace SiteManagement
    Partial Public Class FieldDefinition
        Partial Public Class CollectionWriter
#Region "Private Variables"
            ''' <summary>
            ''' The FieldDefinition whose values this writer stores; its OwnerList supplies the list
            ''' context and, through it, the site connection.
            ''' </summary>
            Private _owner As FieldDefinition
            Private _context As ListDefinition
            Private _requestManager As SharePointConnection
            Private _outputRoot As String
            Private _outputFolder As String
            Private _listWriter As StreamWriter
            Private _listXmlWriter As XmlTextWriter
            Private _pageWriter As StreamWriter
            Private _pageXmlWriter As XmlTextWriter
            Private _indexWriter As StreamWriter
            ''' <summary>
            ''' Full paths of the list, index and current page files, all set by CreatePaths;
            ''' OnCollect replaces the page path each time it moves to a new page.
            ''' </summary>
            Private _indexFilePath, _listFilePath, _pageFilePath As String
            Private _pageNumber As Integer
            ''' <summary>
            ''' Slot number of the next item in the current page. It starts at 1 and rises after
            ''' every item, including items that failed to write, so the page counts as full once
            ''' this exceeds 50000.
            ''' </summary>
            Private _itemsInPage As Integer
            Private _fieldName As String
            Private _targetFolderTitle As String
            ''' <summary>
            ''' ItemID of the item whose field value matched the target folder title, set in
            ''' OnCollect and exposed through FolderKey.
            ''' </summary>
            Private _folderKey As String
            Private _collectRequest As ConnectionSettings
            ''' <summary>
            ''' Set to True by the constructor and again by OnCollect on a title match; BeginCollect
            ''' and CollectFolderContent both branch on it.
            ''' </summary>
            Private _isCollected As Boolean
            ''' <summary>
            ''' Stays Guid.Empty until OnCollect creates a request ID on a title match;
            ''' CollectFolderContent later completes the request with this ID.
            ''' </summary>
            Private _collectRequestId As Guid
            ''' <summary>
            ''' Created on the first CollectFolderContent call and then kept, so every later call
            ''' takes the completion branch instead of dispatching again.
            ''' </summary>
            Private _collectCallback As CollectCallbackHandler

#End Region

#Region "Private Methods"
            ''' <summary>
            ''' Stores the owner and output root, marks collection as complete with no request ID,
            ''' then does all file setup through Initialize.
            ''' </summary>
            Friend Sub New(ByVal owner As FieldDefinition, ByVal outputRoot As String)
                _owner = owner
                _outputRoot = outputRoot
                _isCollected = True
                _collectRequestId = Guid.Empty
                Initialize()
            End Sub

            ''' <summary>
            ''' Links the writer to the owner's list and connection and prepares the files on disk.
            ''' It returns right after setting paging to 1 when there is no list or the context
            ''' version's jkm is below 2, which leaves the output folder and all paths unset.
            ''' </summary>
            Private Sub Initialize()
                _context = _owner.OwnerList
                _requestManager = If(_context Is Nothing, Nothing, _context.SiteConnection)
                _pageNumber = 1
                _itemsInPage = 1
                If (_context Is Nothing) OrElse (_context.Context.Version.jkm < 2) Then Return

                Try
                    Dim itemCount As Integer = _context.ItemCount
                    Dim itemsPerPage As Integer = _context.ItemsPerPage
                    Dim isCustomized As Boolean = _owner.IsCustomized
                    _fieldName = _owner.Name
                    ' A separate request is needed when the list holds more items than one page.
                    If (Not isCustomized) AndAlso (itemCount > itemsPerPage) Then
                        ' Request settings are built only for a field that is not customized, on a
                        ' list with more items than one page holds, for example 120 items at 100
                        ' per page; otherwise a log line is written and _collectRequest stays
                        ' Nothing.
                        _collectRequest = New ConnectionSettings()
                        _collectRequest.Domain = ResourceStrings.hqg() & StringFormat.Quotes(_fieldName) & ResourceStrings.frl()
                        _collectRequest.SiteUrl = ResourceStrings.hqh()
                        _collectRequest.VerboseLogging = True
                    Else
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hpb(), ResourceStrings.jwx(), ResourceStrings.jwz())
                    End If

                Catch exp As Exception
                    ' A failure while reading the counts is logged, and the file setup below still
                    ' runs.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hpb(), ResourceStrings.jwx(), exp.Message)
                End Try

                Dim listId As String = String.Empty
                Dim fieldId As String = String.Empty
                Try
                    listId = _context.ListId.ToString()
                    fieldId = _owner.FieldId2.ToString()

                    ' The folder is root, then list ID, then field ID, so each field of each list
                    ' gets its own folder.
                    _outputFolder = _outputRoot
                    _outputFolder = Path.Combine(_outputFolder, listId)
                    _outputFolder = Path.Combine(_outputFolder, fieldId)
                    ' Create the output directory if it is not already present.
                    If (Not Directory.Exists(_outputFolder)) Then
                        Directory.CreateDirectory(_outputFolder)
                    End If

                    ' Assign the file paths.
                    CreatePaths()

                    ' Open the writer of the first page.
                    OpenPageWriter()

                    ' Write the index file.
                    WriteIndexFile()

                    ' Write the list file that references the pages.
                    WriteListHeader()
                Catch exp As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hpb(), ResourceStrings.hqi(), exp.Message)
                Finally
                    ' Because this is in Finally, the folder and internal name are logged whether
                    ' or not setup succeeded.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hpb(), ResourceStrings.hqi(), ResourceStrings.hqj(), _outputFolder, _owner.InternalName)
                End Try
            End Sub

            ''' <summary>
            ''' Resets paging to page 1 and derives all three paths from the output folder. The page
            ''' file name comes from formatting hno with the page number, so page 1 and page 2 get
            ''' distinct names.
            ''' </summary>
            Private Sub CreatePaths()
                Try
                    _pageNumber = 1
                    _itemsInPage = 1
                    _listFilePath = Path.Combine(_outputFolder, ResourceStrings.hpi())
                    _indexFilePath = Path.Combine(_outputFolder, ResourceStrings.hqe())
                    _pageFilePath = Path.Combine(_outputFolder, String.Format(ResourceStrings.hno(), _pageNumber))
                Catch pathError As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hpb(), ResourceStrings.hqf(), pathError.Message)
                End Try
            End Sub

            ''' <summary>
            ''' Creates the list file anew, overwriting any existing one. Its DOCTYPE uses the index
            ''' file's full path as the system ID, and its root element holds a single entity
            ''' reference for the current page. The writer is closed at the end, so references for
            ''' later pages are added by AddEntityReference editing the saved file.
            ''' </summary>
            Private Sub WriteListHeader()
                Try
                    _listWriter = New StreamWriter(_listFilePath, False, System.Text.Encoding.UTF8)
                    _listXmlWriter = New XmlTextWriter(_listWriter)
                    _listXmlWriter.Formatting = Formatting.Indented
                    _listXmlWriter.WriteStartDocument()
                    _listXmlWriter.WriteDocType(ResourceStrings.hqb(), Nothing, New FileInfo(_indexFilePath).FullName, Nothing)
                    _listXmlWriter.WriteStartElement(ResourceStrings.hqb())
                    ' The entity name is the hps prefix plus the page number; AddEntityReference
                    ' builds names for later pages the same way.
                    _listXmlWriter.WriteEntityRef(ResourceStrings.hps() & _pageNumber)
                    _listXmlWriter.WriteEndElement()
                    _listXmlWriter.WriteEndDocument()
                    _listXmlWriter.Flush()
                    _listXmlWriter.Close()
                    _listXmlWriter = Nothing
                Catch writeError As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hpb(), ResourceStrings.hqc(), ResourceStrings.hqd(), writeError.Message)
                End Try
            End Sub

            ''' <summary>
            ''' Recreates the index file with these lines in order: a fixed first line, a header
            ''' listing the four column names, one line per column name, and a line joining the
            ''' current page number to the page file's name. The four names are the same element
            ''' names that OnCollect writes inside each item.
            ''' </summary>
            Private Sub WriteIndexFile()
                Dim header As New StringBuilder(ResourceStrings.hpy())
                Dim columnNames As List(Of String) = New List(Of String)()

                Try
                    ' Column names in the index file.
                    columnNames.Add(ResourceStrings.eof())
                    columnNames.Add(ResourceStrings.ebn())
                    columnNames.Add(ResourceStrings.hnp())
                    columnNames.Add(ResourceStrings.fma())

                    ' Initialize 
                    _indexWriter = New StreamWriter(_indexFilePath, False, System.Text.Encoding.UTF8)

                    If (Not _indexWriter Is Nothing) Then
                        ' Write initial data.
                        _indexWriter.WriteLine(ResourceStrings.hpz())
                        ' AppendFieldList adds the four names to the hpy header on a single line.
                        _indexWriter.WriteLine(AppendFieldList(header, columnNames))

                        ' Add each of the column names, as a separate line in the file.
                        columnNames.ForEach(AddressOf WriteIndexLine)

                        ' Only the quoted file name of the page goes into this line, not its full
                        ' path.
                        _indexWriter.WriteLine(ResourceStrings.hpu() & _pageNumber & ResourceStrings.hpv() & StringFormat.DoubleQuotes(New FileInfo(_pageFilePath).Name) & ResourceStrings.fiy())

                        ' Flush the data into the index file.
                        _indexWriter.Flush()
                        _indexWriter.Close()
                        _indexWriter = Nothing
                    End If
                Catch exp As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hpb(), ResourceStrings.hqa(), exp.Message)
                End Try
            End Sub

            ''' <summary>
            ''' Opens the current page file in append mode, so reopening it after a close continues
            ''' the same file instead of truncating it. WriteStartDocument is never called on this
            ''' writer, so the page holds only item elements.
            ''' </summary>
            Private Sub OpenPageWriter()
                Try
                    _pageWriter = New StreamWriter(_pageFilePath, True, System.Text.Encoding.UTF8)
                    _pageXmlWriter = New XmlTextWriter(_pageWriter)
                    _pageXmlWriter.Formatting = Formatting.Indented
                    _pageXmlWriter.Flush()
                Catch writeError As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hpb(), ResourceStrings.hpx(), writeError.Message)
                End Try
            End Sub

            ''' <summary>
            ''' Registers a newly started page in both files: it appends the page's line to the
            ''' index file and then adds its entity reference to the list file. OnCollect calls this
            ''' after advancing _pageNumber and _pageFilePath.
            ''' </summary>
            Private Sub AppendIndexEntry()
                Try
                    _indexWriter = New StreamWriter(_indexFilePath, True, System.Text.Encoding.UTF8)

                    If (Not _indexWriter Is Nothing) Then
                        _indexWriter.WriteLine(ResourceStrings.hpu() & _pageNumber & ResourceStrings.hpv() & StringFormat.DoubleQuotes(New FileInfo(_pageFilePath).Name) & ResourceStrings.fiy())
                        _indexWriter.Flush()
                        _indexWriter.Close()
                        _indexWriter = Nothing

                        ' This runs only after the index line has been written.
                        AddEntityReference()

                    End If
                Catch appendError As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hpb(), ResourceStrings.hpw(), appendError.Message)
                End Try
            End Sub

            ''' <summary>
            ''' Loads the saved list file, appends an entity reference for the current page as the
            ''' last child of the node below the root, and saves it back over the same file. If the
            ''' list file is missing, nothing changes.
            ''' </summary>
            Private Sub AddEntityReference()
                Try
                    Dim listDocument As New XmlDocument()
                    If (File.Exists(_listFilePath)) Then
                        listDocument.Load(_listFilePath)
                        Dim xmlNavigation As XPathNavigator = listDocument.CreateNavigator()
                        xmlNavigation.MoveToFirstChild()
                        Using ew As XmlWriter = xmlNavigation.AppendChild()
                            ew.WriteEntityRef(ResourceStrings.hps() & _pageNumber)
                        End Using

                        listDocument.Save(_listFilePath)
                    End If
                Catch exp As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hpb(), ResourceStrings.hpt(), exp.Message)
                End Try
            End Sub

            ''' <summary>
            ''' Appends each column name to the header, followed by the eod separator, except the
            ''' last name, which is followed by hpo. For example, names A, B, C, D give header, then
            ''' A sep B sep C sep D end. An empty list leaves the header unchanged, and the same
            ''' builder is returned.
            ''' </summary>
            Private Function AppendFieldList(ByVal header As StringBuilder, ByVal columnNames As List(Of String)) As StringBuilder
                Try
                    For intCount As Integer = 0 To columnNames.Count - 1
                        If (intCount <> columnNames.Count - 1) Then 'append except for last time.
                            header.Append(columnNames(intCount) + ResourceStrings.eod())
                        Else
                            header.Append(columnNames(intCount) + ResourceStrings.hpo())
                        End If
                    Next
                Catch appendError As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hpp(), ResourceStrings.hpq(), appendError.Message)
                End Try
                Return header
            End Function

            ''' <summary>
            ''' Called by List.ForEach in WriteIndexFile; it wraps one name between hpm and hpn and
            ''' does nothing when the index writer is not open.
            ''' </summary>
            Private Sub WriteIndexLine(ByVal columnName As String)
                If (_indexWriter IsNot Nothing) Then
                    _indexWriter.WriteLine(ResourceStrings.hpm() + columnName + ResourceStrings.hpn())
                End If
            End Sub
#End Region

#Region "Internal Methods"
            ''' <summary>
            ''' Only the counters go back to 1; _pageFilePath still names whichever page was opened
            ''' last.
            ''' </summary>
            Friend Sub ResetPaging()
                _itemsInPage = 1
                _pageNumber = 1
            End Sub

            ' Returns the file value stored for the given key.
            Friend Function LookupFileValue(ByVal itemKey As String) As String
                Dim xpathQuery As String = String.Empty
                Dim fileValue As String

                ' The eds resource string is returned when nothing matches, when the matched item
                ' lacks the value child, or on any error.
                fileValue = ResourceStrings.eds()
                Dim readerSettings As New XmlReaderSettings()
                ' DTD processing is allowed and DTD validation is selected, so the reader
                ' processes the list file's DOCTYPE, which names the index file that has a line
                ' for each page.
                readerSettings.ProhibitDtd = False
                readerSettings.ValidationType = ValidationType.DTD
                Dim listFile As String = String.Empty

                Try
                    listFile = Path.Combine(_outputFolder, ResourceStrings.hpi())
                    ' The query is hpj, the key in quotes, then efj; only the first matching node
                    ' is used.
                    xpathQuery = ResourceStrings.hpj() + StringFormat.Quotes(itemKey) + ResourceStrings.efj()
                    Try
                        ' FileMode.Open throws when the list file does not exist, and the inner
                        ' catch turns that into the default value.
                        Using listStream As New FileStream(listFile, FileMode.Open)
                            Dim listReader As XmlReader = XmlReader.Create(listStream, readerSettings)
                            If (Not listReader.EOF) Then
                                Dim xpaDoc As New XPathDocument(listReader)
                                Dim navigator As XPathNavigator = xpaDoc.CreateNavigator()
                                Dim xPathExp As XPathExpression = navigator.Compile(xpathQuery)
                                Dim nodeIterator As XPathNodeIterator = navigator.Select(xPathExp)

                                If (nodeIterator.MoveNext()) Then
                                    ' The value read is the ebn child, which OnCollect fills with
                                    ' the item's ItemID. A match without that child fails on the
                                    ' next line and falls back to the default.
                                    Dim valueNode As XPathNavigator = nodeIterator.Current.SelectSingleNode(ResourceStrings.ebn())
                                    fileValue = valueNode.Value

                                End If
                            End If
                        End Using
                    Catch readError As Exception
                        fileValue = ResourceStrings.eds()
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hpb(), ResourceStrings.hpl(), listFile, itemKey, readError.Message)
                    End Try
                Catch lookupError As Exception
                    fileValue = ResourceStrings.eds()
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hpb(), ResourceStrings.hpl(), lookupError.Message)
                End Try

                Return fileValue
            End Function

            ' Returns the item stored for the given key.
            Friend Function LookupIndexedItem(ByVal itemKey As String) As FieldDefinition.ListItemInfo
                Dim xpathQuery As String = String.Empty
                ' This default ListItemInfo is what the method returns when the key has no match.
                Dim itemInfo As New FieldDefinition.ListItemInfo

                Dim readerSettings As New XmlReaderSettings()
                readerSettings.ProhibitDtd = False
                readerSettings.ValidationType = ValidationType.DTD
                Dim listFile As String = String.Empty

                Try
                    listFile = Path.Combine(_outputFolder, ResourceStrings.hpi())
                    xpathQuery = ResourceStrings.hpj() + StringFormat.Quotes(itemKey) + ResourceStrings.efj()
                    ' Runs the same lookup as LookupFileValue, but reads three children of the
                    ' match: eof, which holds the ItemUrl; hnp, which holds iyt; and ebn, which
                    ' holds the ItemID.
                    Using listStream As New FileStream(listFile, FileMode.Open)
                        Dim listReader As XmlReader = XmlReader.Create(listStream, readerSettings)
                        If (Not listReader.EOF) Then
                            Dim xpaDoc As New XPathDocument(listReader)
                            Dim navigator As XPathNavigator = xpaDoc.CreateNavigator()
                            Dim xPathExp As XPathExpression = navigator.Compile(xpathQuery)
                            Dim nodeIterator As XPathNodeIterator = navigator.Select(xPathExp)

                            If (nodeIterator.MoveNext()) Then
                                Dim idNode As XPathNavigator = nodeIterator.Current.SelectSingleNode(ResourceStrings.eof())
                                Dim folderNode As XPathNavigator = nodeIterator.Current.SelectSingleNode(ResourceStrings.hnp())
                                Dim valueNode As XPathNavigator = nodeIterator.Current.SelectSingleNode(ResourceStrings.ebn())
                                ' The type is chosen in this order: a true hnp value gives Folder,
                                ' otherwise a list BaseType of 1 gives File, otherwise ListItem.
                                ' The ItemID goes through CInt, so a non-numeric value throws into
                                ' the catch.
                                If (folderNode.ValueAsBoolean = True) Then
                                    itemInfo = New FieldDefinition.ListItemInfo(idNode.Value, RemoteObjectType.Folder, CInt(valueNode.Value))
                                ElseIf (_context.BaseType = 1) Then 'Is Document Library 
                                    itemInfo = New FieldDefinition.ListItemInfo(idNode.Value, RemoteObjectType.File, CInt(valueNode.Value))
                                Else
                                    itemInfo = New FieldDefinition.ListItemInfo(idNode.Value, RemoteObjectType.ListItem, CInt(valueNode.Value))
                                End If
                            End If
                        End If
                    End Using
                Catch lookupError As Exception
                    ' Any failure, such as a missing list file, a missing child or a bad number,
                    ' yields an empty ListItemInfo.
                    itemInfo = New FieldDefinition.ListItemInfo()
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hpb(), ResourceStrings.hpk(), listFile, itemKey, lookupError.Message)
                End Try

                Return itemInfo
            End Function

            Friend ReadOnly Property IndexExists() As Boolean
                Get
                    ' Checks for a file at the same path that CreatePaths gives _listFilePath.
                    Return File.Exists(Path.Combine(_outputFolder, ResourceStrings.hpi()))
                End Get
            End Property

            Friend ReadOnly Property FolderKey() As String
                Get
                    Return _folderKey
                End Get
            End Property

            Friend ReadOnly Property RequestId() As Guid
                Get
                    Return _collectRequestId
                End Get
            End Property

            Friend ReadOnly Property IsCollected() As Boolean
                Get
                    Return _isCollected
                End Get
            End Property

            Friend Sub StartCollection()
                Try
                    ' Collection always starts from the list's ParentFolder; errors are logged,
                    ' not raised.
                    CollectFolderContent(_context.ParentFolder)
                Catch startError As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hpb(), ResourceStrings.hph(), startError.Message)
                End Try
            End Sub

            ''' <summary>
            ''' Records the title that OnCollect compares values against, runs the collection, and
            ''' then closes the open writers. The paging counters are reset only when collection is
            ''' not complete.
            ''' </summary>
            Friend Sub BeginCollect(ByVal folderTitle As String)
                _targetFolderTitle = folderTitle
                StartCollection()
                ClosePageWriters()
                If (_isCollected <> True) Then 'only if the status is not complete
                    ResetPaging()
                End If
            End Sub

            ''' <summary>
            ''' Works in two phases. The first call creates the callback handler, dispatches a
            ''' CollectFolderContent request and returns. Each later call, with the handler already
            ''' set, reopens the page writer and completes the request by _collectRequestId when
            ''' _isCollected is True, and only logs otherwise.
            ''' </summary>
            Private Sub CollectFolderContent(ByVal folder As String)
                Try
                    If (_collectCallback Is Nothing) Then
                        _collectCallback = New CollectCallbackHandler(Me, folder)
                        _requestManager.DispatchCollectRequest(RequestType.CollectFolderContent, _collectCallback, False, "")
                        Return
                    End If

                    ' Complete the request once the folder has been found.
                    If (_isCollected = True) Then
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hpb(), ResourceStrings.hpd(), ResourceStrings.hpe())
                        OpenPageWriter()
                        _requestManager.CompleteRequest(_collectRequestId)
                    Else
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hpb(), ResourceStrings.hpd(), ResourceStrings.hpf())
                    End If
                Catch exp As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hpb(), ResourceStrings.hpg(), exp.Message)
                End Try
            End Sub

            ''' <summary>
            ''' Rebuilds the output from scratch. The open writers are closed first because their
            ''' files sit in the folder that is deleted recursively. The folder is then recreated,
            ''' Initialize's order is repeated (paths, page writer, index, list file), and
            ''' collection starts again.
            ''' </summary>
            Friend Sub ResetOutputFolder()
                Try
                    ' Delete the directory if it exists.
                    If (Directory.Exists(_outputFolder)) Then
                        ClosePageWriters()
                        Directory.Delete(_outputFolder, True)
                    End If

                    ' Create the output directory if it is not already present.
                    If (Not Directory.Exists(_outputFolder)) Then
                        Directory.CreateDirectory(_outputFolder)

                    End If

                    ' CreatePaths resets paging to page 1, so the rebuilt output starts with a
                    ' single page.
                    CreatePaths()
                    OpenPageWriter()
                    WriteIndexFile()
                    WriteListHeader()

                    ' Request the folder content collection.
                    StartCollection()
                Catch exp As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hpb(), ResourceStrings.hpc(), exp.Message)
                End Try
            End Sub

            ''' <summary>
            ''' Flushes, closes and clears the page XML writer, the list XML writer and the index
            ''' writer, each only if it is set. OnCollect reopens the page through OpenPageWriter
            ''' when it finds _pageXmlWriter is Nothing.
            ''' </summary>
            Friend Sub ClosePageWriters()
                Try
                    If (_pageXmlWriter IsNot Nothing) Then
                        _pageXmlWriter.Flush()
                        _pageXmlWriter.Close()
                        _pageXmlWriter = Nothing
                    End If

                    If (_listXmlWriter IsNot Nothing) Then
                        _listXmlWriter.Flush()
                        _listXmlWriter.Close()
                        _listXmlWriter = Nothing
                    End If

                    If (_indexWriter IsNot Nothing) Then
                        _indexWriter.Flush()
                        _indexWriter.Close()
                        _indexWriter = Nothing
                    End If
                Catch closeError As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hpb(), ResourceStrings.hpr(), closeError.Message)
                End Try
            End Sub
#End Region

#Region "Nested Classes"

            Partial Friend Class CollectCallbackHandler
                Implements ICollectListener

                ''' <summary>
                ''' Captures the owning writer, along with its collect request settings, list ID and
                ''' site URL, when the handler is created.
                ''' </summary>
                Friend Sub New(ByVal writer As FieldDefinition.CollectionWriter, ByVal relativeUrl As String)
                    _ownerScope = writer
                    _relativeUrl = relativeUrl
                    _viewQuery = _ownerScope._collectRequest
                    _listGuid = _ownerScope._context.ListId
                    _url = _ownerScope._context.Context.SiteUrl
                End Sub

                ''' <summary>
                ''' Handles one collected item. It reads the owner field's value, moves to a new
                ''' page file when the current one is full, and writes an item element with four
                ''' children. It then checks whether the value names the target folder.
                ''' </summary>
                Public Sub OnCollect(ByVal result As CollectResult2) Implements ICollectListener.OnCollect
                    Dim resultData As CollectResultData = result
                    Dim fieldValue As String = String.Empty
                    Dim itemStarted As Boolean = False

                    Try
                        ' When jkm is above 1, the text value is read through
                        ' iyz.FieldValuesAsText; otherwise it comes from row 0 of MetadataTable. A
                        ' failure on the first path is logged, and the value stays empty.
                        If (_ownerScope._owner.Site.Version.jkm > 1) Then
                            Try
                                fieldValue = resultData.iyz.FieldValuesAsText(_ownerScope._owner.Name)
                            Catch exp As Exception
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hnl(), ResourceStrings.hnm(), ResourceStrings.hnn())
                            End Try
                        Else
                            fieldValue = CType(resultData.MetadataTable.Rows(0).Item(_ownerScope._owner.Name), String)
                        End If


                        ' _itemsInPage starts at 1 and rises after each item, so after 50000 items
                        ' it is 50001 and the next call starts page 2. Each page therefore holds
                        ' 50000 items.
                        If (_ownerScope._itemsInPage > 50000) Then
                            _ownerScope.ClosePageWriters()
                            _ownerScope._itemsInPage = 1
                            _ownerScope._pageNumber += 1
                            _ownerScope._pageFilePath = Path.Combine(_ownerScope._outputFolder, String.Format(ResourceStrings.hno(), _ownerScope._pageNumber))

                            ' Opening and then closing the new page's writer creates its file on
                            ' disk before AppendIndexEntry adds it to the index and list files;
                            ' the writer is then reopened to take this item.
                            _ownerScope.OpenPageWriter()
                            _ownerScope.ClosePageWriters()
                            _ownerScope.AppendIndexEntry()
                            _ownerScope.OpenPageWriter()
                        ElseIf (_ownerScope._pageXmlWriter Is Nothing) Then 'if the file has been already closed  
                            _ownerScope.OpenPageWriter()
                        End If

                        ' The children follow the order of the index's column names: ItemUrl under
                        ' eof, ItemID under ebn, iyt under hnp and the field value under fma.
                        _ownerScope._pageXmlWriter.WriteStartElement(ResourceStrings.edr())
                        itemStarted = True
                        ' write the id
                        _ownerScope._pageXmlWriter.WriteStartElement(ResourceStrings.eof())
                        _ownerScope._pageXmlWriter.WriteValue(resultData.ItemUrl)
                        _ownerScope._pageXmlWriter.WriteEndElement()
                        ' write the fileref
                        _ownerScope._pageXmlWriter.WriteStartElement(ResourceStrings.ebn())
                        _ownerScope._pageXmlWriter.WriteValue(resultData.ItemID)
                        _ownerScope._pageXmlWriter.WriteEndElement()

                        ' write the folder
                        _ownerScope._pageXmlWriter.WriteStartElement(ResourceStrings.hnp())
                        _ownerScope._pageXmlWriter.WriteValue(resultData.iyt)
                        _ownerScope._pageXmlWriter.WriteEndElement()

                        ' write the field value
                        _ownerScope._pageXmlWriter.WriteStartElement(ResourceStrings.fma())
                        _ownerScope._pageXmlWriter.WriteValue(fieldValue)
                        _ownerScope._pageXmlWriter.WriteEndElement()


                    Catch ex9 As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.fjn(), ResourceStrings.fee(), ex9.Message)
                    Finally
                        ' When itemStarted is set, one end element is written and the page is
                        ' flushed even if a child write threw. The counter rises in every case.
                        If (itemStarted) Then
                            _ownerScope._pageXmlWriter.WriteEndElement()
                            _ownerScope._pageXmlWriter.Flush()
                        End If
                        _ownerScope._itemsInPage += 1
                    End Try

                    Try
                        ' The match is checked only when no correlation is pending on the
                        ' connection. The comparison ignores case and uses the invariant culture.
                        If (Not _ownerScope._requestManager.IsCorrelationPending) Then
                            If (String.Compare(fieldValue, _ownerScope._targetFolderTitle, True, Globalization.CultureInfo.InvariantCulture) = 0) Then
                                ' On a match, the ItemID becomes FolderKey, collection is marked
                                ' complete, and a new request ID is stored for
                                ' CollectFolderContent to complete.
                                _ownerScope._folderKey = resultData.ItemID
                                _ownerScope._isCollected = True
                                _ownerScope._collectRequestId = _ownerScope._requestManager.CreateRequestId(RequestType.CollectFolderContent)
                            End If
                        End If
                    Catch compareError As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.fjn(), ResourceStrings.fee(), ResourceStrings.hnq(), compareError.Message)
                    End Try
                End Sub
            End Class
#End Region
        End Class
    End Class
End Namespace
