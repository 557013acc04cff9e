' Builds a local XML cache of one list's items and answers lookups from it, and resolves taxonomy
' term values through the taxonomy web service. LocalCacheProvider sends an ItemUrlRequest to the
' request manager. Each collected item comes back through OnCollect, which writes an Item element
' with URL, ID, IsFolder and the field's text value, and starts a new numbered cache file every
' 50000 items. Collection pauses on the first item whose value matches the searched value, and a
' later EnumerateItems call resumes it. Lookups run XPath over itemcache.xml with DTD processing
' on. TaxonomyServiceConsumer fetches a term set summary once and searches it, falling back to a
' label search.
Imports Pelvera.Windows.Application.Logging
Imports System.Xml
Imports System.Xml.XPath
Imports System.Text
Imports System.IO
Imports Pelvera.SharePoint.Remoting.TaxonomyManagement
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.Windows.Application.Text
Imports Pelvera.Windows.Application.Data
Imports Pelvera.SharePoint.Remoting.Schema
Namespace Pelvera.SharePoint.Remoting

    Partial Public Class SPField
        Implements ICloneable, IRemoteObject, ICopyable(Of SPField, FieldCreateSchema, FieldCreateSchema)


        Partial Public Class LocalCacheProvider

            ''' <summary>
            ''' List being cached; its ID and parent web URL feed the collection request, and its
            ''' BaseType decides between File and ListItem in GetRelativeUrlForColumnValue.
            ''' </summary>
            Private m_list As SPList
            ''' <summary>
            ''' Sends the collection request, and suspends and resumes it around a value match.
            ''' </summary>
            Private m_requestManager As HttpRequestManager
            ''' <summary>
            ''' Folder holding itemcache.xml and the numbered itemcache{N}.txt files;
            ''' StartCachingFromScratch deletes and recreates it as a whole.
            ''' </summary>
            Private m_localCahceFolderPath As String
            ''' <summary>
            ''' Closed by CloseCacheFile after xmlWriter and before IndexFileWriter.
            ''' </summary>
            Private writerToTextFile As XmlTextWriter
            ''' <summary>
            ''' Receives the Item elements written by OnCollect; it is Nothing while no cache file
            ''' is open, and OnCollect checks for that before writing.
            ''' </summary>
            Private xmlWriter As XmlTextWriter
            ''' <summary>
            ''' Receives element declarations from WriteInitialDTDHeadersForCacheFiles; those writes
            ''' are skipped while it is Nothing.
            ''' </summary>
            Private IndexFileWriter As StreamWriter
            ''' <summary>
            ''' XML document that AppendEntityRefToXML loads, extends and saves back in place.
            ''' </summary>
            Private m_filePath As String

            ''' <summary>
            ''' Store the last cache file number
            ''' </summary>
            ''' <remarks></remarks>
            Private m_cacheFileNumber As Integer

            ''' <summary>
            ''' hold the count of items cached in the current cache file
            ''' </summary>
            ''' <remarks></remarks>
            Private itemsInCurrentCacheFile As Integer

            ''' <summary>
            ''' Hold the value which needs to be collected
            ''' </summary>
            ''' <remarks></remarks>
            Private valueToCollect As String
            ''' <summary>
            ''' Hold the ID of the item related to collected item
            ''' </summary>
            ''' <remarks></remarks>
            Private idOfItemToCollect As String
            ''' <summary>
            ''' Set by OnCollect when a value match suspends the request, and cleared by
            ''' OnEndCollect on any other kind of end; EnumerateItems, StartCachingFrom and
            ''' StartCachingFromScratch branch on it.
            ''' </summary>
            Private isCollectionSuspended As Boolean
            ''' <summary>
            ''' Handle returned by SuspendRequest and later handed back to ResumeRequest.
            ''' </summary>
            Private idOfSuspendedRequest As Guid

#Region "Private Functions"
            ''' <summary>
            ''' This function will append entity reference to  the cache index
            ''' </summary>
            ''' <remarks></remarks>
            Private Sub AppendEntityRefToXML()
                ' Loads the whole document, adds one entity reference for the current cache file
                ' number and saves it over the same path; any failure is logged and swallowed.
                Try
                    Dim cacheFileXml As New XmlDocument
                    ' When the file does not exist nothing is written.
                    If File.Exists(m_filePath) Then
                        cacheFileXml.Load(m_filePath)
                        Dim nav As XPathNavigator = cacheFileXml.CreateNavigator()
                        ' From the document root this lands on the first child, which is where the
                        ' reference gets appended as a last child.
                        nav.MoveToFirstChild()
                        Using writer As XmlWriter = nav.AppendChild()
                            ' With m_cacheFileNumber = 3 this writes the reference &entity3;.
                            writer.WriteEntityRef("entity" & m_cacheFileNumber)
                        End Using
                        cacheFileXml.Save(m_filePath)
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter().WriteToLog("LocalCacheProvider", "AppendEntityRefToXML", ex.Message)
                End Try
            End Sub
            ''' <summary>
            ''' Close open file handle
            ''' </summary>
            ''' <remarks></remarks>
            Friend Sub CloseCacheFile()
                Try
                    ' Each writer is set to Nothing after closing, so a second call skips it and
                    ' OnCollect's Nothing check knows it must open a file again.
                    If Not xmlWriter Is Nothing Then
                        xmlWriter.Flush()
                        xmlWriter.Close()
                        xmlWriter = Nothing
                    End If


                    If Not writerToTextFile Is Nothing Then
                        writerToTextFile.Flush()
                        writerToTextFile.Close()
                        writerToTextFile = Nothing
                    End If

                    If Not IndexFileWriter Is Nothing Then
                        IndexFileWriter.Flush()
                        IndexFileWriter.Close()
                        IndexFileWriter = Nothing
                    End If

                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter().WriteToLog("LocalCacheProvider", "CloseCacheFile", ex.Message)
                End Try
            End Sub
            ''' <summary>
            ''' Inserts the ENTITY references for each cache files in the index file
            ''' </summary>
            ''' <param name="builder"></param>
            ''' <param name="copyOfEntityList"></param>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Private Function WriteInitialDTDHeaders(ByVal builder As StringBuilder, ByVal copyOfEntityList As List(Of String)) As StringBuilder

                ' Joins the entity names with commas and closes the last one with ")>"; for
                ' {"entity1","entity2"} it appends "entity1,entity2)>". An empty list leaves the
                ' builder unchanged.
                Try
                    Dim index As Integer = 0
                    While index < copyOfEntityList.Count
                        'writes an entity declaration for each cache file
                        If index <> copyOfEntityList.Count - 1 Then
                            builder.Append(copyOfEntityList(index) & Chr(44))
                        Else
                            builder.Append(copyOfEntityList(index) & ")>")
                        End If
                        index += 1
                    End While
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter().WriteToLog("XMLFileWriter", "WriteInitialDTDHeaders", ex.Message)
                End Try
                Return builder
            End Function

            ''' <summary>
            ''' Write Initial XML DTD to the given XML
            ''' </summary>
            ''' <param name="entityName"></param>
            ''' <remarks></remarks>
            Private Sub WriteInitialDTDHeadersForCacheFiles(ByVal entityName As String)
                ' Does nothing unless the index writer is open.
                If Not IndexFileWriter Is Nothing Then
                    IndexFileWriter.WriteLine("<!ELEMENT " & entityName & " (#PCDATA)>")
                End If
            End Sub

            ''' <summary>
            ''' Resets the cache file counters to their start values
            ''' </summary>
            ''' <remarks></remarks>
            Friend Sub SetStartValues()
                ' Starting at 1 gives exactly 50000 items per file: after item 50000 the counter
                ' reads 50001, so the next OnCollect rolls over before it writes.
                itemsInCurrentCacheFile = 1
                m_cacheFileNumber = 1
            End Sub

#End Region
            ''' <summary>
            ''' Finds the first cached Item whose Value equals columnValue and returns its ID text.
            ''' Returns "-1" when there is no match, the index file is missing, or reading fails.
            ''' </summary>
            Friend Function GetIDForColumnValue(ByVal columnValue As String) As String
                Dim id As String = String.Empty
                Dim itemId As String = "-1"
                Dim readerSettings As New XmlReaderSettings
                ' DTD processing is allowed and used so the DTD and the entity references in the
                ' index are processed while the document is read.
                readerSettings.ProhibitDtd = False
                readerSettings.ValidationType = ValidationType.DTD

                Dim m_indexCache As String = String.Empty
                Try
                    m_indexCache = Path.Combine(m_localCahceFolderPath, "itemcache.xml")
                    ' XPath "=" compares strings exactly and case-sensitively, unlike the
                    ' case-insensitive match that suspends collection in OnCollect.
                    id = "/IncrementalLocalCache/Item[Value= " & StringFormat.Quotes(columnValue) & "]"
                    Try

                        ' FileMode.Open throws when itemcache.xml is absent; the inner Catch then
                        ' turns that into "-1" and logs the path and value.
                        Using inputStream As New FileStream(m_indexCache, FileMode.Open)

                            Dim reader = XmlReader.Create(inputStream, readerSettings)
                            ' An empty stream yields no match and leaves the result at "-1".
                            If Not reader.EOF Then
                                Dim pathDocument = New XPathDocument(reader)
                                Dim navigator = pathDocument.CreateNavigator()
                                Dim compiledExpression = navigator.Compile(id)
                                Dim nodeIterator = navigator.Select(compiledExpression)
                                ' Only the first matching Item is used, even if the value occurs
                                ' more than once.
                                If nodeIterator.MoveNext() Then
                                    ' If the Item has no ID child, idNode is Nothing, reading
                                    ' Value throws, and the Catch returns "-1".
                                    Dim idNode = nodeIterator.Current.SelectSingleNode("ID")
                                    itemId = idNode.Value
                                End If
                            End If
                        End Using
                    Catch ex As Exception
                        itemId = "-1"
                        ErrorLog.ActiveErrorLogWriter().WriteToLog("LocalCacheProvider", "GetIDForColumnValue", m_indexCache, columnValue, ex.Message)
                    End Try
                Catch ex As Exception
                    itemId = "-1"
                    ErrorLog.ActiveErrorLogWriter().WriteToLog("LocalCacheProvider", "GetIDForColumnValue", ex.Message)
                End Try
                Return itemId
            End Function

            ''' <summary>
            ''' Same lookup as GetIDForColumnValue, but returns a RelativeUrlDetails built from URL, IsFolder and
            ''' ID. Returns Nothing on no match or any error.
            ''' </summary>
            Friend Function GetRelativeUrlForColumnValue(ByVal columnValue As String) As RelativeUrlDetails
                Dim id As String = String.Empty
                Dim relativeUrl As RelativeUrlDetails = Nothing
                Dim readerSettings As New XmlReaderSettings
                readerSettings.ProhibitDtd = False
                readerSettings.ValidationType = ValidationType.DTD

                Dim m_indexCache As String = String.Empty
                Try
                    m_indexCache = Path.Combine(m_localCahceFolderPath, "itemcache.xml")
                    id = "/IncrementalLocalCache/Item[Value= " & StringFormat.Quotes(columnValue) & "]"
                    Try

                        Using inputStream As New FileStream(m_indexCache, FileMode.Open)

                            Dim reader = XmlReader.Create(inputStream, readerSettings)
                            If Not reader.EOF Then
                                Dim pathDocument = New XPathDocument(reader)
                                Dim navigator = pathDocument.CreateNavigator()
                                Dim compiledExpression = navigator.Compile(id)
                                Dim nodeIterator = navigator.Select(compiledExpression)
                                If nodeIterator.MoveNext() Then
                                    Dim urlNode = nodeIterator.Current.SelectSingleNode("URL")
                                    Dim isFolderNode = nodeIterator.Current.SelectSingleNode("IsFolder")
                                    Dim idNode = nodeIterator.Current.SelectSingleNode("ID")

                                    ' The object type follows from the cached values: IsFolder
                                    ' "true" gives Folder; otherwise a list with BaseType 1 gives
                                    ' File and any other base type gives ListItem.
                                    If isFolderNode.ValueAsBoolean() Then
                                        ' A missing node or a non-numeric ID makes this throw, and
                                        ' the Catch returns Nothing.
                                        relativeUrl = New RelativeUrlDetails(urlNode.Value, RemoteObjectType.Folder, CInt(idNode.Value))
                                    Else
                                        If m_list.BaseType = 1 Then
                                            relativeUrl = New RelativeUrlDetails(urlNode.Value, RemoteObjectType.File, CInt(idNode.Value))
                                        Else
                                            relativeUrl = New RelativeUrlDetails(urlNode.Value, RemoteObjectType.ListItem, CInt(idNode.Value))
                                        End If

                                    End If
                                End If
                            End If
                        End Using
                    Catch ex As Exception
                        relativeUrl = Nothing
                        ErrorLog.ActiveErrorLogWriter().WriteToLog("LocalCacheProvider", "GetRelativeUrlForColumnValue", m_indexCache, columnValue, ex.Message)
                    End Try
                Catch ex As Exception
                    relativeUrl = Nothing
                    ErrorLog.ActiveErrorLogWriter().WriteToLog("LocalCacheProvider", "GetRelativeUrlForColumnValue", ex.Message)
                End Try

                Return relativeUrl
            End Function

            ''' <summary>
            ''' Check whether the incremental cache file exists.
            ''' </summary>
            ''' <value></value>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Friend ReadOnly Property FileExist() As Boolean
                Get
                    ' Checks only the index file, not the numbered cache files.
                    Return File.Exists(Path.Combine(m_localCahceFolderPath, "itemcache.xml"))
                End Get
            End Property

            ''' <summary>
            ''' Returns the ID of the item whose value matched when collection was suspended, not
            ''' the searched text.
            ''' </summary>
            Friend ReadOnly Property SearchedValue() As String
                Get
                    Return idOfItemToCollect
                End Get
            End Property

            ''' <summary>
            ''' Handle of the suspended request; it is only meaningful while IsCacheSuspended is
            ''' True.
            ''' </summary>
            Friend ReadOnly Property IDSearchedValue() As Guid
                Get
                    Return idOfSuspendedRequest
                End Get
            End Property

            Friend ReadOnly Property IsCacheSuspended() As Boolean
                Get
                    Return isCollectionSuspended
                End Get
            End Property

            ''' <summary>
            ''' Starts or resumes collection from the list's server-relative URL; exceptions are
            ''' logged and not rethrown.
            ''' </summary>
            Friend Sub StartCaching()
                Try
                    EnumerateItems(m_list.ServerRelativeUrl)
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("LocalCacheProvider", "StartCaching", ex.Message)
                End Try
            End Sub


            ''' <summary>
            ''' Runs one pass that stops at the first item whose value matches searchValue or at the
            ''' end of the list.
            ''' </summary>
            Friend Sub StartCachingFrom(ByVal searchValue As String)
                valueToCollect = searchValue
                StartCaching()
                ' Writers are closed after every pass, so the next pass or resume has to reopen
                ' its file.
                CloseCacheFile()
                ' Counters are reset only when the pass did not end in suspension; a resume
                ' continues counting in the current file.
                If Not isCollectionSuspended Then
                    SetStartValues()
                End If

            End Sub


            Private _itemUrlCollector As ItemUrlRequest
            Private Sub EnumerateItems(ByVal relativeURL As String)
                Try

                    ' Only the first call starts a collection request. _itemUrlCollector is cleared
                    ' only by StartCachingFromScratch after a finished run, so other later calls only
                    ' resume a suspended request or log that caching is done.
                    If _itemUrlCollector Is Nothing Then
                        ' The list's relative URL is stored as the request's RelativeUrl.
                        _itemUrlCollector = New ItemUrlRequest(Me, relativeURL)
                        m_requestManager.SendRequest(RequestType.CollectFolderContent, _itemUrlCollector, False, "")
                    Else
                        If isCollectionSuspended Then
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("LocalCacheProvider", "EnumerateItem", "Resuming cache")
                            ' Called before the request resumes, because StartCachingFrom closed
                            ' the writers when the pass was suspended.
                            WriteTheXMLHeadersDTD()
                            m_requestManager.ResumeRequest(idOfSuspendedRequest)
                        Else
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("LocalCacheProvider", "EnumerateItem", "Caching is done")
                        End If
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter().WriteToLog("LocalCacheProvider", "EnumerateItems", ex.Message)
                End Try
            End Sub

            ''' <summary>
            ''' Deletes the cache folder with everything in it, recreates it empty and starts
            ''' collection again; failures are logged.
            ''' </summary>
            Friend Sub StartCachingFromScratch()
                Try
                    If Directory.Exists(m_localCahceFolderPath) Then
                        Directory.Delete(m_localCahceFolderPath, True)
                    End If
                    If Not Directory.Exists(m_localCahceFolderPath) Then
                        Directory.CreateDirectory(m_localCahceFolderPath)
                    End If
                    ' When a run is suspended the collector is kept, so StartCaching resumes that
                    ' request instead of sending a new one.
                    If Not isCollectionSuspended Then
                        _itemUrlCollector = Nothing
                    End If
                    StartCaching()

                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter().WriteToLog("LocalCacheProvider", "StartCachingFromScratch", ex.Message)
                End Try
            End Sub
            ''' <summary>
            ''' Callback object the request manager drives during collection; it writes each item
            ''' into its LocalCacheProvider's cache and decides when to suspend.
            ''' </summary>
            Friend Class ItemUrlRequest
                Implements IListItemCollectRequest
                Private m_proxy As LocalCacheProvider
                Private m_searchValue As String
                Private m_query As SPQuery
                Private m_listGuid As Guid
                Private m_webUrl As String

                ''' <summary>
                ''' Query, list ID and web URL are copied from the provider when the object is built
                ''' and are not re-read later.
                ''' </summary>
                Friend Sub New(ByVal proxy As LocalCacheProvider, ByVal searchValue As String)
                    m_proxy = proxy
                    m_searchValue = searchValue
                    m_query = m_proxy.m_query
                    m_listGuid = m_proxy.m_list.ID
                    m_webUrl = m_proxy.m_list.ParentWeb.Url


                End Sub

                ''' <summary>
                ''' Handles one collected item: it reads the field's text value, rolls over to a new
                ''' cache file when needed, writes the Item element, and then decides whether to
                ''' suspend.
                ''' </summary>
                Public Sub OnCollect(ByVal result As RequestResult) Implements IListItemCollectRequest.OnCollect
                    Dim itemRequestResult As ListItemRequestResult = DirectCast(result, ListItemRequestResult)

                    Dim filedvalue As String = String.Empty
                    Try

                        ' Webs of version family above 1 read the value from FieldValuesAsText;
                        ' others read it from the first metadata row. On failure the value stays
                        ' empty and the item is still written.
                        If m_proxy.m_field.ParentWeb.Version.Family > 1 Then
                            Try
                                filedvalue = itemRequestResult.ListItem.FieldValuesAsText(m_proxy.m_field.InternalName)
                            Catch ex As Exception
                                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPField.LocalCacheProvider", "OnCollectListItem", "could not retrieve fieldValue")
                            End Try
                        Else
                            Try
                                filedvalue = CStr(itemRequestResult.MetadataTable.Rows(0).Item(m_proxy.m_field.InternalName))
                            Catch ex As Exception
                                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPField.LocalCacheProvider", "OnCollectListItem", "could not retrieve fieldValue")
                            End Try
                        End If

                        ' Rollover: close the current files, reset the item count, open the next
                        ' numbered file, add it to the index, then prepare the writer again so
                        ' this item goes into the new file.
                        If m_proxy.itemsInCurrentCacheFile > 50000 Then
                            m_proxy.CloseCacheFile()
                            m_proxy.itemsInCurrentCacheFile = 1
                            m_proxy.m_cacheFileNumber += 1
                            ' Going from file 1 to file 2 gives the path itemcache2.txt inside the
                            ' cache folder.
                            m_proxy.m_cacheFilePath = Path.Combine(m_proxy.m_localCahceFolderPath, String.Format("itemcache{0}.txt", m_proxy.m_cacheFileNumber))
                            m_proxy.WriteTheXMLHeadersDTD()
                            m_proxy.CloseCacheFile()
                            m_proxy.AppendCacheFileToIndex()
                            m_proxy.WriteTheXMLHeadersDTD()
                        ElseIf m_proxy.xmlWriter Is Nothing Then
                            m_proxy.WriteTheXMLHeadersDTD()
                        End If
                        ' Each item becomes <Item><URL/><ID/><IsFolder/><Value/></Item>, which is
                        ' the layout the lookup XPath expressions expect.
                        m_proxy.xmlWriter.WriteStartElement("Item")
                        m_proxy.xmlWriter.WriteStartElement("URL")
                        m_proxy.xmlWriter.WriteValue(itemRequestResult.ItemUrl)
                        m_proxy.xmlWriter.WriteEndElement()
                        m_proxy.xmlWriter.WriteStartElement("ID")
                        m_proxy.xmlWriter.WriteValue(itemRequestResult.ItemID)
                        m_proxy.xmlWriter.WriteEndElement()
                        m_proxy.xmlWriter.WriteStartElement("IsFolder")
                        m_proxy.xmlWriter.WriteValue(itemRequestResult.IsFolder)
                        m_proxy.xmlWriter.WriteEndElement()
                        m_proxy.xmlWriter.WriteStartElement("Value")
                        m_proxy.xmlWriter.WriteValue(filedvalue)
                        m_proxy.xmlWriter.WriteEndElement()
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter().WriteToLog("ItemUrlRequest", "OnCollect", ex.Message)
                    Finally
                        ' The Item element is closed and counted even when writing its children
                        ' failed, so failed items still count toward the 50000 limit.
                        m_proxy.xmlWriter.WriteEndElement()
                        m_proxy.xmlWriter.Flush()
                        m_proxy.itemsInCurrentCacheFile += 1
                    End Try
                    Try
                        Dim IsSuspended As Integer
                        ' Suspends only when the manager has no suspend already requested and the
                        ' value equals valueToCollect, ignoring case with invariant culture. For
                        ' valueToCollect "Alpha" and a value of "ALPHA" the compare returns 0, so
                        ' the request is suspended.
                        If m_proxy.m_requestManager.SuspendRequested OrElse (String.Compare(filedvalue, m_proxy.valueToCollect, True, System.Globalization.CultureInfo.InvariantCulture) <> 0) Then
                            IsSuspended = 0
                        Else
                            ' In Visual Basic -1 is True, so the If below suspends; 0 means go on.
                            IsSuspended = -1
                        End If
                        If IsSuspended Then
                            ' The matching item has already been written to the cache before the
                            ' request is suspended.
                            m_proxy.idOfItemToCollect = itemRequestResult.ItemID
                            m_proxy.isCollectionSuspended = True
                            m_proxy.idOfSuspendedRequest = m_proxy.m_requestManager.SuspendRequest(RequestType.CollectFolderContent)
                        End If

                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter().WriteToLog("ItemUrlRequest", "OnCollect", "CancelRequest", ex.Message)
                    End Try


                End Sub

                ''' <summary>
                ''' Any end other than a suspension clears the suspended flag, so the next
                ''' EnumerateItems call only logs that caching is done, and StartCachingFrom resets
                ''' the counters.
                ''' </summary>
                Public Sub OnEndCollect(ByVal state As ListItemCollectState) Implements IListItemCollectRequest.OnEndCollect
                    If state <> ListItemCollectState.EndBySuspend Then
                        m_proxy.isCollectionSuspended = False
                    End If
                End Sub

                ''' <summary>
                ''' Notifications are ignored.
                ''' </summary>
                Public Sub OnNotify(ByVal notificationEventType As NotificationEventType) Implements IListItemCollectRequest.OnNotify
                    'NOP
                End Sub

                ''' <summary>
                ''' False asks for items as well as folders.
                ''' </summary>
                Public ReadOnly Property CollectFolderOnly() As Boolean Implements IListItemCollectRequest.CollectFolderOnly
                    Get
                        Return False
                    End Get
                End Property

                Public Sub OnPrepareCollect() Implements IListItemCollectRequest.OnPrepareCollect
                    'NOP
                End Sub

                ''' <summary>
                ''' Returns the relative URL passed in by EnumerateItems, which is the list's
                ''' server-relative URL.
                ''' </summary>
                Public ReadOnly Property RelativeUrl() As String Implements IListItemCollectRequest.RelativeUrl
                    Get
                        Return m_searchValue
                    End Get
                End Property

                ''' <summary>
                ''' No view is used; the query held in m_query is returned by ViewQuery instead.
                ''' </summary>
                Public ReadOnly Property ViewGuid() As Guid Implements IListItemCollectRequest.ViewGuid
                    Get
                        Return Guid.Empty
                    End Get
                End Property
                Public ReadOnly Property ViewQuery() As SPQuery Implements IListItemCollectRequest.ViewQuery
                    Get
                        Return m_query
                    End Get
                End Property
                Public ReadOnly Property ListGuid() As Guid Implements IListItemCollectRequest.ListGuid
                    Get
                        Return m_listGuid
                    End Get
                End Property
                Public ReadOnly Property Url() As String Implements IListItemCollectRequest.Url
                    Get
                        Return m_webUrl
                    End Get
                End Property
                ''' <summary>
                ''' Requests data row results, which is the form the metadata table branch in
                ''' OnCollect reads.
                ''' </summary>
                Public ReadOnly Property CollectResultType() As RequestResultType Implements IListItemCollectRequest.CollectResultType
                    Get
                        Return RequestResultType.DataRow
                    End Get
                End Property

                ''' <summary>
                ''' Ignored results are neither written nor counted.
                ''' </summary>
                Public Sub OnIgnore(ByVal result As RequestResult) Implements IListItemCollectRequest.OnIgnore
                    'NOP
                End Sub
            End Class

        End Class

        Partial Public Class TaxonomyServiceConsumer
            Private m_parentField As SPField
            Private taxonomyList As SPList
            Private requestManager As HttpRequestManager
            ''' <summary>
            ''' Term set summary XML, fetched by GetTermSetSummary and reused by TryResolvingTerm.
            ''' </summary>
            Private termSetSummary As String = String.Empty
            ''' <summary>
            ''' Despite its name, this is set to True only when fetching the summary failed. It
            ''' stops TryResolvingTerm from trying again, so lookups go straight to the label
            ''' search.
            ''' </summary>
            Private termSetSummaryRetrieved As Boolean = False
            ''' <summary>
            ''' Last term resolved by TryResolvingTerm, or Nothing.
            ''' </summary>
            Private resultingTerm As TermDetails = Nothing
            Private resultingTerms As List(Of TermDetails)
            Private termSearchPending As Boolean = True

            ''' <summary>
            ''' Uses the containing list's request manager when the field belongs to a list;
            ''' otherwise it uses the parent web's request manager.
            ''' </summary>
            Friend Sub New(ByVal parentField As SPField)
                m_parentField = parentField
                ' SPField.TaxonomyServiceConsumer.vb reads the same field as SpecifiedField.
                SpecifiedField = parentField
                If m_parentField.ContainingList IsNot Nothing Then
                    taxonomyList = m_parentField.ContainingList
                    requestManager = taxonomyList.RequestManager
                Else
                    requestManager = m_parentField.ParentWeb.RequestManager
                End If
            End Sub

            ''' <summary>
            ''' Calls GetTermSets for the field's term store and term set and stores the returned
            ''' XML in termSetSummary; on failure it logs and marks the fetch as failed, and the
            ''' client is always disposed.
            ''' </summary>
            Private Sub GetTermSetSummary()
                Dim taxonomyServiceClient As Taxonomywebservice = Nothing
                Try
                    ' Fixed request fragments passed unchanged to GetTermSets.
                    Dim lcidVersionTimeStamp As String = "<timeStamp>633992461437070000</timeStamp>"
                    Dim lcidVersion As String = "<version>0</version>"
                    Dim termstoreId As String = String.Format("<termStoreId>{0}</termStoreId>", m_parentField.TaxonomySspID)
                    Dim termSetId As String = String.Format("<termSetId>{0}</termSetId>", m_parentField.TermSetID)
                    Dim reqLCIDVersion As Integer = 0
                    Dim version As String = Nothing
                    taxonomyServiceClient = New Taxonomywebservice()
                    Dim workingWebUrl As String = String.Empty
                    If taxonomyList Is Nothing Then
                        workingWebUrl = m_parentField.ParentWeb.Url
                        taxonomyServiceClient.Url = HttpRequestManager.GetManagementUrl(m_parentField.ParentWeb.Url, HttpRequestManager.SPWebServiceManagementName.TaxonomyService)
                    Else
                        workingWebUrl = taxonomyList.ParentWeb.Url
                        taxonomyServiceClient.Url = HttpRequestManager.GetManagementUrl(taxonomyList.ParentWeb.Url, HttpRequestManager.SPWebServiceManagementName.TaxonomyService)
                    End If

                    taxonomyServiceClient.Credentials = requestManager.Credentials
                    requestManager.AssociateCredentialConfiguration(taxonomyServiceClient, workingWebUrl)
                    termSetSummary = taxonomyServiceClient.GetTermSets(termstoreId, termSetId, reqLCIDVersion, lcidVersionTimeStamp, lcidVersion, version)
                    ' On success the failure flag is cleared and no term search is pending.
                    termSetSummaryRetrieved = False
                    termSearchPending = False
                Catch ex As Exception
                    termSetSummaryRetrieved = True
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPField.TaxonomyServiceConsumer", "Initialize", ex.Message)
                Finally
                    ' Runs on success and on failure, so each call releases its own client.
                    If taxonomyServiceClient IsNot Nothing Then
                        taxonomyServiceClient.Dispose()
                        taxonomyServiceClient = Nothing
                    End If
                End Try
            End Sub


            ''' <summary>
            ''' Looks up a term set's name in the summary by matching attribute a9 to termSetID and
            ''' returning a12; returns an empty string when nothing matches or on error.
            ''' </summary>
            Public Function GetTermSetNameByGUId(ByVal termSetID As String) As String

                Dim termSetName As String = String.Empty
                ' Fetches the summary again on every call, replacing the cached one.
                GetTermSetSummary()

                Try
                    ' An empty summary makes Parse throw, so the method logs the error and returns
                    ' an empty name.
                    Dim element As XElement = XElement.Parse(termSetSummary)
                    Dim btnode As XElement = element.Element("TermStore")
                    If btnode IsNot Nothing Then
                        For Each node As XElement In btnode.Elements()
                            ' Every child is checked and no loop exit is taken, so the last match
                            ' wins.
                            If node.@a9 = termSetID Then
                                termSetName = node.@a12
                            End If
                        Next
                    End If

                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPField.TaxonomyServiceConsumer", "GetTermSetNameByGUId", m_parentField.DisplayName, ex.Message)
                End Try
                Return termSetName

            End Function

            ''' <summary>
            ''' Resolves a typed value to a term and returns whether one was found; the term stays
            ''' in resultingTerm. It searches the cached summary when one is available and otherwise
            ''' falls back to a label search.
            ''' </summary>
            Friend Function TryResolvingTerm(ByVal value As String, ByVal searchType As TaxonomyServiceSearchType) As Boolean
                Dim valueEntered As String = String.Empty
                Dim isAbsoluteTermPath As Boolean = False
                Dim parentTermValue As String = String.Empty
                Dim termPathName As String = String.Empty
                Dim parentPathNames As String = String.Empty

                Try
                    resultingTerm = Nothing
                    termSearchPending = True
                    valueEntered = value.Trim()
                    termPathName = valueEntered
                    ' A path splits at its last bar: "Root|Child|Leaf" gives term "Leaf" and
                    ' parent "Root|Child", which becomes "Root;Child". For "|A|B" one leading bar
                    ' is stripped from the parent, giving term "B" and parent "A".
                    If valueEntered.IndexOf("|") >= 0 Or searchType = TaxonomyServiceSearchType.SearchByAbsoluteTermPath Then
                        isAbsoluteTermPath = True
                        Dim indexOfTermRootLastString As Integer = valueEntered.LastIndexOf("|")
                        If indexOfTermRootLastString > -1 Then
                            termPathName = valueEntered.Substring(indexOfTermRootLastString + 1)
                            parentTermValue = valueEntered.Substring(0, indexOfTermRootLastString).Trim
                            If parentTermValue.StartsWith("|") Then
                                parentTermValue = parentTermValue.Substring(1)
                            End If
                            parentPathNames = parentTermValue.Replace("|", ";")
                        End If
                    End If

                    ' The summary is fetched only when it is still empty and no earlier fetch has
                    ' failed.
                    If String.IsNullOrEmpty(termSetSummary) And Not termSetSummaryRetrieved Then
                        GetTermSetSummary()
                    End If
                    If Not String.IsNullOrEmpty(termSetSummary) Then
                        Using textReader As New StringReader(termSetSummary)

                            ' Here we are using XPath to locate the required information.
                            Dim xpathDoc As XPathDocument = New XPathDocument(textReader)
                            Dim navigator As XPathNavigator = xpathDoc.CreateNavigator()

                            ' Xpath query
                            Dim queryText As String = String.Format("/Container/TermStore/T/LS/TL[fennodex:string-equals-invariant-ignorecase(@a32,{0})]", ToXPathLiteral(termPathName))
                            ' The context also carries the custom
                            ' string-equals-invariant-ignorecase function used in the query, which
                            ' matches attribute a32 against the term name without regard to case.
                            Dim mgr As New XPathXsltContext()
                            ' The fennodex prefix must be registered on the same context passed to
                            ' SetContext. Otherwise Select cannot resolve the custom function.
                            mgr.AddNamespace("fennodex", "urn:schemas-pelvera-com:xslt")
                            ' The term name goes in as a quoted XPath literal from ToXPathLiteral,
                            ' so quotes in user input cannot break the query.
                            Dim expression As XPathExpression = navigator.Compile(queryText)
                            expression.SetContext(mgr)
                            Dim nodeIterator As XPathNodeIterator = navigator.Select(expression)
                            ' Count is 0 when no label matches, and the result stays Nothing.
                            If nodeIterator.Count = 0 Then
                                resultingTerm = Nothing
                            Else
                                ' Tries each matching label in turn and stops at the first one
                                ' that ParseTermSetResult turns into a term.
                                While resultingTerm Is Nothing AndAlso nodeIterator.MoveNext()

                                    Dim node As XPathNavigator = nodeIterator.Current
                                    ' Two moves up go from the label element to its term element,
                                    ' whose XML is then parsed.
                                    If node IsNot Nothing AndAlso node.MoveToParent AndAlso node.MoveToParent Then
                                        Dim itemXML As String = node.OuterXml
                                        resultingTerm = ParseTermSetResult(itemXML, "//T/TMS/TM", termPathName, parentPathNames, searchType, m_parentField.TermSetID)
                                    End If
                                End While
                            End If

                        End Using
                    Else
                        ' Without a summary, the exact label search is used, and the search is
                        ' marked as no longer pending.
                        resultingTerm = GetTermSearch(termPathName, parentPathNames, searchType, m_parentField.TermSetID)
                        termSearchPending = False
                    End If
                Catch ex As Exception
                    resultingTerm = Nothing
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPField.TaxonomyServiceConsumer", "SearchTerm", ex.Message)
                End Try
                ' Any exception clears the result, so the method returns False.
                Return resultingTerm IsNot Nothing
            End Function


            ''' <summary>
            ''' Wraps a value as an XPath string literal. Text without double quotes gets double
            ''' quotes; text with double quotes but no single quotes gets single quotes; otherwise
            ''' it builds concat over the pieces around each double quote.
            ''' </summary>
            Private Shared Function ToXPathLiteral(ByVal value As String) As String
                If value.IndexOf(""""c) < 0 Then
                    Return """" & value & """"
                End If
                If value.IndexOf("'"c) < 0 Then
                    Return "'" & value & "'"
                End If
                ' For He said "hi" it's the parts are [He said , hi, it's] and the result is
                ' concat("He said ",'"',"hi",'"'," it's").
                Dim parts As String() = value.Split(""""c)
                Return "concat(""" & String.Join(""",'""',""", parts) & """)"
            End Function

            ''' <summary>
            ''' Runs an exact-match GetTermsByLabel search with LCID 0 and parses the result below
            ''' /TermStore/T/TMS/TM, a root path different from the one used for the summary.
            ''' </summary>
            Private Function GetTermSearch(ByVal textToSearch As String, ByVal parentTerm As String, ByVal termSearchType As TaxonomyServiceSearchType, ByVal termSetId As String) As TermDetails
                Const nodePath As String = "/TermStore/T/TMS/TM"

                Dim xmlResult As String = String.Empty
                Dim taxonomyServiceClientBTmr As Taxonomywebservice = Nothing
                Try
                    taxonomyServiceClientBTmr = New Taxonomywebservice()
                    Dim workingWebUrl As String = String.Empty
                    If taxonomyList Is Nothing Then
                        workingWebUrl = m_parentField.ParentWeb.Url
                        taxonomyServiceClientBTmr.Url = HttpRequestManager.GetManagementUrl(m_parentField.ParentWeb.Url, HttpRequestManager.SPWebServiceManagementName.TaxonomyService)
                    Else
                        workingWebUrl = taxonomyList.ParentWeb.Url
                        taxonomyServiceClientBTmr.Url = HttpRequestManager.GetManagementUrl(taxonomyList.ParentWeb.Url, HttpRequestManager.SPWebServiceManagementName.TaxonomyService)
                    End If

                    taxonomyServiceClientBTmr.Credentials = requestManager.Credentials
                    requestManager.AssociateCredentialConfiguration(taxonomyServiceClientBTmr, workingWebUrl)
                    ' The number of results is capped by the containing list's
                    ' MaxTaxonomyCollectionResultSize.
                    xmlResult = taxonomyServiceClientBTmr.GetTermsByLabel(textToSearch, 0, StringMatchOption.ExactMatch, taxonomyList.MaxTaxonomyCollectionResultSize, String.Empty, False)
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPField.TaxonomyServiceConsumer", "GetTermByLabelSearch", ex.Message)
                Finally
                    If taxonomyServiceClientBTmr IsNot Nothing Then
                        taxonomyServiceClientBTmr.Dispose()
                        taxonomyServiceClientBTmr = Nothing
                    End If
                End Try
                ' If the service call failed, xmlResult is still empty and that empty string is
                ' passed to ParseTermSetResult.
                Return ParseTermSetResult(xmlResult, nodePath, textToSearch, parentTerm, termSearchType, termSetId)
            End Function

        End Class

    End Class
End Namespace
