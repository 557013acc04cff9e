' Looks up items in a field's parent SharePoint list and turns them into server-relative URLs,
' item IDs and object types by calling the Lists web service; it also forwards term creation to a
' taxonomy consumer. Each lookup builds Query, ViewFields and QueryOptions nodes, sends them
' through GetListItems with the parent web's credentials, and parses the rs:data rows of the reply
' into RelativeUrlDetails. The list-returning overload can instead answer from a local cache when
' reference caching is required and the cache's field pool exists. The lookup methods log failures
' and report them through their ByRef message instead of throwing, and return whatever they had
' built.
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Text
Imports System.Web
Imports System.Web.Services.Protocols
Imports System.Xml

Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.SharePoint.Remoting.Diagnostics
Imports Pelvera.SharePoint.Remoting.Schema
Imports Pelvera.SharePoint.Remoting.ListManagement
Imports Microsoft.SharePoint.Client

Namespace Pelvera.SharePoint.Remoting
    Partial Public Class SPField
        Implements ICloneable, RequestManagement.IRemoteObject, RequestManagement.ICopyable(Of SPField, FieldCreateSchema, FieldCreateSchema)

        ''' <summary>
        ''' Cache used by the list-returning GetRelativeUrlForColumnValue. It is consulted only when
        ''' IsReferenceCachingRequired is true, this reference is set and FieldPoolCreated is true;
        ''' otherwise that method queries the server.
        ''' </summary>
        Private localCache As LocalCacheProvider
        ''' <summary>
        ''' Taxonomy service consumer that AddTerm delegates to; when it is Nothing, AddTerm adds no
        ''' term.
        ''' </summary>
        Private taxonomy As TaxonomyServiceConsumer

        ''' <summary>
        ''' Passes the parent term GUID and the term hierarchy string straight to the taxonomy
        ''' consumer and returns its TermDetails. When no consumer is set, no call is made and the
        ''' variable is returned without having been assigned.
        ''' </summary>
        Public Function AddTerm(ByVal parentTermGuid As String, ByVal termHierarchy As String) As SPField.TaxonomyServiceConsumer.TermDetails
            Dim termDetails As SPField.TaxonomyServiceConsumer.TermDetails
            If Not Me.taxonomy Is Nothing Then
                termDetails = Me.taxonomy.AddTerm(parentTermGuid, termHierarchy)
            End If
            Return termDetails
        End Function

        ''' <summary>
        ''' Returns every match for columnValue on this field, up to 100 rows, either from the local
        ''' cache or from a GetListItems call. On failure the list comes back empty or partly
        ''' filled, and message carries the reason. A trailing asterisk, or one at each end, turns
        ''' the match into a prefix or substring search.
        ''' </summary>
        Friend Function GetRelativeUrlForColumnValue(ByVal columnValue As String, ByVal folderPath As String, ByRef message As String) As List(Of RelativeUrlDetails)
            Dim lists As Lists = Nothing
            Dim encodedColumnValue As String = String.Empty
            Dim cachedResult As RelativeUrlDetails = New RelativeUrlDetails
            Dim relativeUrls As New List(Of RelativeUrlDetails)
            Dim doc As XmlDocument
            Dim docFileRef As XmlDocument
            Dim ndQuery As XmlNode
            Dim ndViewFields As XmlNode
            Dim ndQueryOptions As XmlNode
            Dim listItemResponse As XmlNode
            Try
                ' An empty message on return means no handler below wrote an error. The caller
                ' cannot rely on the list alone, because a failure still returns a list.
                message = String.Empty
                Dim relativeUrl As String = String.Empty
                Dim objectType As String = String.Empty
                ' A field with no parent list has no list ID or web URL to query. The method
                ' therefore returns an empty list and explains why in message.
                If Not ParentList Is Nothing Then
                    ' This exception is caught by the handlers at the end of the method, so the
                    ' caller sees it only as message text and an empty result.
                    If ParentWeb.Version.Family = SPVersionFamily.SharePoint2003 Then
                        Throw New RemotingException("Equivalent SharePoint 2003 module yet to be implemented against this feature")
                    Else
                        ' Cache path: the server is not contacted at all, and the single cached
                        ' entry becomes the whole result.
                        If Me.IsReferenceCachingRequired AndAlso Not localCache Is Nothing AndAlso localCache.FieldPoolCreated Then
                            cachedResult = localCache.GetRelativeUrlColumnValue(columnValue)
                            Dim isCacheEmpty As Boolean = False
                            ' A failed read of RelativeUrl is treated as a miss, so the value is
                            ' still added to the cache and looked up again below.
                            Try
                                isCacheEmpty = (cachedResult.RelativeUrl = String.Empty)
                            Catch ex As Exception
                                isCacheEmpty = True
                                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPField", "GetRelativeUrlColumnValue", "Start searching", ex.Message)
                            End Try
                            Try
                                ' On a miss the value is first added to the cache and then read
                                ' back. The added entry is returned, even if its RelativeUrl is
                                ' still empty.
                                If (isCacheEmpty) Then
                                    localCache.AddValueToCache(columnValue)
                                    cachedResult = localCache.GetRelativeUrlColumnValue(columnValue)
                                    relativeUrls.Add(cachedResult)
                                Else
                                    relativeUrls.Add(cachedResult)
                                End If
                            Catch ex As Exception
                                ' A cache failure leaves relativeUrls empty. The message names the
                                ' field and the value so the caller can report which lookup
                                ' failed.
                                message = ex.Message & " [" & Me.DisplayName & "] [" & columnValue & "] "
                                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPField", "GetRelativeUrlColumnValue", ex.Message)
                            End Try
                        Else
                            doc = New XmlDocument
                            docFileRef = New XmlDocument()
                            ' Picks the CAML comparison from the asterisks. For example, "*Plan*"
                            ' gives Contains on "Plan", "Plan*" gives BeginsWith on "Plan", and
                            ' "Plan" gives Eq on "Plan".
                            Dim method As String = "Eq"
                            If columnValue.StartsWith("*") And columnValue.EndsWith("*") Then
                                method = "Contains"
                            ElseIf columnValue.EndsWith("*") Then
                                method = "BeginsWith"
                            Else
                                method = "Eq"
                            End If
                            ' Removes every asterisk, including any in the middle of the value.
                            ' CAML Contains and BeginsWith take a plain value, so the wildcard
                            ' marks must not reach the server.
                            columnValue = columnValue.Replace("*", "")
                            ' Encoded so that &, < or > in the value cannot break the CAML passed
                            ' to InnerXml. For example, "R&D" becomes "R&amp;D".
                            encodedColumnValue = HttpUtility.HtmlEncode(columnValue)
                            ndQuery = doc.CreateElement("Query")
                            ' InternalName goes into the Name attribute as it is. Only the value
                            ' is encoded, so the field's internal name must not contain quotes or
                            ' markup.
                            ndQuery.InnerXml = "<Where><" & method & "><FieldRef Name=""" & Me.InternalName & """ /><Value Type=""Text"">" & encodedColumnValue & "</Value></" & method & "></Where>"
                            ndViewFields = doc.CreateElement("ViewFields")
                            ' Asks the server for only the four columns the row parser reads: ID,
                            ' FileRef, FSObjType and DocIcon.
                            ndViewFields.InnerXml = "<FieldRef Name='ID' /><FieldRef Name='FileRef' /><FieldRef Name='FSObjType' /><FieldRef Name='DocIcon' />"
                            ndQueryOptions = doc.CreateElement("QueryOptions")
                            ' RecursiveAll returns both folders and items from every subfolder.
                            ' When folderPath is given, the Folder element limits the search to
                            ' that folder; the path is encoded for the same reason as the value.
                            If String.IsNullOrEmpty(folderPath) Then
                                ndQueryOptions.InnerXml = "<IncludeMandatoryColumns>FALSE</IncludeMandatoryColumns>" & _
                                                          "<ViewAttributes Scope=""RecursiveAll"" />"
                            Else
                                ndQueryOptions.InnerXml = "<IncludeMandatoryColumns>FALSE</IncludeMandatoryColumns>" & _
                                                          "<ViewAttributes Scope=""RecursiveAll"" />" & _
                                                          "<Folder>" & HttpUtility.HtmlEncode(folderPath) & "</Folder>"
                            End If
                            lists = New Lists
                            lists.Url = Me.ParentList.ParentWeb.Url & "/_vti_bin/lists.asmx"
                            lists.Credentials = Me.ParentList.ParentWeb.RequestManager.Credentials
                            Me.ParentList.ParentWeb.RequestManager.AssociateCredentialConfiguration(lists, Me.ParentList.ParentWeb.Url)
                            ' The list is addressed by its ID and no view name is passed, so only
                            ' the built query applies. The row limit of 100 caps how many matches
                            ' this overload can return.
                            listItemResponse = lists.GetListItems(Me.ParentList.ID.ToString(), Nothing, ndQuery, ndViewFields, "100", ndQueryOptions, Nothing)
                            ' The reply node is reloaded into a document of its own so that the
                            ' DocumentElement("rs:data") indexer can find the data element by its
                            ' qualified name. If that element is absent, the loop below fails and
                            ' the outer handler sets message.
                            docFileRef.LoadXml("<?xml version='1.0' encoding='utf-8' ?>" & listItemResponse.OuterXml)
                            Dim listItemData As XmlElement = docFileRef.DocumentElement("rs:data")
                            For Each elmList As XmlElement In listItemData.ChildNodes
                                ' Each row has its own handler, so one bad row records its error
                                ' in message and the loop goes on to the next row.
                                Try
                                    If elmList.HasAttribute("ows_FileRef") Then
                                        relativeUrl = elmList.Attributes("ows_FileRef").Value
                                        ' FileRef comes back as an ID, ";#" and a path. For
                                        ' example, "7;#Shared Documents/a.docx" becomes "/Shared
                                        ' Documents/a.docx". Without a "#", IndexOf returns -1, so
                                        ' the whole value gets a leading slash.
                                        relativeUrl = "/" & relativeUrl.Substring(relativeUrl.IndexOf("#") + 1)
                                    End If
                                    ' FSObjType also arrives in "id;#flag" form. When it is
                                    ' missing, a row that has a DocIcon is treated as non-folder
                                    ' (";#0") and any other row as a folder (";#1"), so that the
                                    ' EndsWith check below works the same way in both cases.
                                    If elmList.HasAttribute("ows_FSObjType") Then
                                        objectType = elmList.Attributes("ows_FSObjType").Value
                                    Else
                                        If elmList.HasAttribute("ows_DocIcon") Then
                                            objectType = ";#0"
                                        Else
                                            objectType = ";#1"
                                        End If
                                    End If
                                    ' A new instance is made for each row so that every list entry
                                    ' is a separate object and not the same one overwritten.
                                    cachedResult = New RelativeUrlDetails
                                    If elmList.HasAttribute("ows_ID") Then
                                        ' CInt throws on a non-numeric ID. That exception is
                                        ' caught by the row handler, and the row is skipped.
                                        cachedResult.ItemID = CInt(elmList.Attributes("ows_ID").Value)
                                    End If
                                    cachedResult.RelativeUrl = relativeUrl
                                    ' Any value ending in "#1" is a folder. Any other value
                                    ' becomes File or ListItem depending on the parent list's
                                    ' BaseType: 1 gives File.
                                    If objectType.EndsWith("#1") Then
                                        cachedResult.UrlType = RequestManagement.RemoteObjectType.Folder
                                    Else
                                        If Me.ParentList.BaseType = 1 Then
                                            cachedResult.UrlType = RequestManagement.RemoteObjectType.File
                                        Else
                                            cachedResult.UrlType = RequestManagement.RemoteObjectType.ListItem
                                        End If
                                    End If
                                    relativeUrls.Add(cachedResult)
                                Catch ex As Exception
                                    ' Only the last row error is kept, and it is not logged or
                                    ' given the field and value suffix that the outer handlers
                                    ' add.
                                    message = ex.Message
                                End Try
                            Next
                        End If
                    End If
                Else
                    message = "Unable to retrieve relative URL as field is not associated with any SharePoint list. [" & Me.DisplayName & "] [" & columnValue & "] "
                End If
            Catch ex As SoapException
                ' Web service faults carry the useful text in Detail rather than in Message, so
                ' that text is reported together with the field name and the value.
                message = ex.Detail.InnerText & " [" + Me.DisplayName & "] [" & columnValue & "] "
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPField", "GetRelativeUrlForColumnValue", message)
            Catch ex As Exception
                message = ex.Message & " [" + Me.DisplayName & "] [" & columnValue & "] "
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPField", "GetRelativeUrlForColumnValue", message)
            Finally
                ' The service proxy is disposed on every path, including after a SOAP fault,
                ' because it is created inside the Try block.
                If Not lists Is Nothing Then
                    lists.Dispose()
                    lists = Nothing
                End If
                doc = Nothing
                docFileRef = Nothing
                ndViewFields = Nothing
                ndQueryOptions = Nothing
                ndQuery = Nothing
                listItemResponse = Nothing
            End Try
            ' Returns an empty list when nothing matched or the lookup failed; check message to
            ' tell these cases apart.
            Return relativeUrls
        End Function

        ''' <summary>
        ''' Returns the first row whose field value equals columnValue exactly. columnValueMode is
        ''' sent as the Folder to search in, and scope chooses the view scope. If no row matches or
        ''' an error occurs, a new, unfilled RelativeUrlDetails is returned with message explaining
        ''' any failure.
        ''' </summary>
        Friend Function GetRelativeUrlForColumnValue(ByVal columnValue As String, ByVal columnValueMode As String, ByVal scope As SPViewScope, ByRef message As String) As RelativeUrlDetails
            Dim lists As Lists = Nothing
            Dim encodedColumnValue As String = String.Empty
            ' Returned as it is when the reply has no rows, so callers see default values instead
            ' of Nothing.
            Dim relativeUrlForField As New RelativeUrlDetails
            Dim doc As XmlDocument
            Dim docFileRef As XmlDocument
            Dim ndQuery As XmlNode
            Dim ndViewFields As XmlNode
            Dim ndQueryOptions As XmlNode
            Dim listItemResponse As XmlNode
            Try
                message = String.Empty
                Dim relativeUrl As String = String.Empty
                Dim objectType As String = String.Empty
                If Not ParentList Is Nothing Then
                    If ParentWeb.Version.Family = SPVersionFamily.SharePoint2003 Then
                        Throw New RemotingException("Equivalent SharePoint 2003 module yet to be implemented against this feature")
                    Else
                        doc = New XmlDocument
                        docFileRef = New XmlDocument()
                        ' This overload does not handle wildcards: asterisks are encoded and
                        ' compared literally under Eq.
                        encodedColumnValue = HttpUtility.HtmlEncode(columnValue)
                        ndQuery = doc.CreateElement("Query")
                        ndQuery.InnerXml = "<Where><Eq><FieldRef Name=""" & Me.InternalName & """ /><Value Type=""Text"">" & encodedColumnValue & "</Value></Eq></Where>"
                        ndViewFields = doc.CreateElement("ViewFields")
                        ndViewFields.InnerXml = "<FieldRef Name='ID' /><FieldRef Name='FileRef' /><FieldRef Name='FSObjType' /><FieldRef Name='DocIcon' />"

                        ndQueryOptions = doc.CreateElement("QueryOptions")
                        Dim sbQueryOptions As StringBuilder = New StringBuilder()
                        ' columnValueMode is encoded before it is inserted into the XML.
                        If String.IsNullOrEmpty(columnValueMode) Then
                            sbQueryOptions.Append("<IncludeMandatoryColumns>FALSE</IncludeMandatoryColumns>")
                        Else
                            ' The folder path is encoded before it becomes Folder element text; an
                            ' empty or missing value searches from the list root.
                            sbQueryOptions.Append("<IncludeMandatoryColumns>FALSE</IncludeMandatoryColumns>" & "<Folder>" & HttpUtility.HtmlEncode(columnValueMode) & "</Folder>")
                        End If
                        ' Only RecursiveAll, Recursive and FilesOnly produce a ViewAttributes
                        ' element. Any other scope value sends none, so the server's own default
                        ' scope applies.
                        If scope = SPViewScope.RecursiveAll Then
                            sbQueryOptions.Append("<ViewAttributes Scope=""RecursiveAll"" />")
                        ElseIf scope = SPViewScope.Recursive Then
                            sbQueryOptions.Append("<ViewAttributes Scope=""Recursive"" />")
                        ElseIf scope = SPViewScope.FilesOnly Then
                            sbQueryOptions.Append("<ViewAttributes Scope=""FilesOnly"" />")
                        End If
                        ndQueryOptions.InnerXml = sbQueryOptions.ToString()

                        lists = New Lists
                        lists.Url = Me.ParentList.ParentWeb.Url & "/_vti_bin/lists.asmx"
                        lists.Credentials = Me.ParentList.ParentWeb.RequestManager.Credentials
                        Me.ParentList.ParentWeb.RequestManager.AssociateCredentialConfiguration(lists, Me.ParentList.ParentWeb.Url)
                        ' The row limit is 1 because only the first match is used below.
                        listItemResponse = lists.GetListItems(Me.ParentList.ID.ToString(), Nothing, ndQuery, ndViewFields, "1", ndQueryOptions, Nothing)
                        docFileRef.LoadXml("<?xml version='1.0' encoding='utf-8' ?>" & listItemResponse.OuterXml)
                        Dim listItemData As XmlElement = docFileRef.DocumentElement("rs:data")
                        ' The loop body runs at most once: Exit For follows the first row, even
                        ' when parsing that row failed and only set message.
                        For Each elmList As XmlElement In listItemData.ChildNodes
                            Try
                                If elmList.HasAttribute("ows_FileRef") Then
                                    relativeUrl = elmList.Attributes("ows_FileRef").Value
                                    relativeUrl = "/" & relativeUrl.Substring(relativeUrl.IndexOf("#") + 1)
                                End If
                                If elmList.HasAttribute("ows_FSObjType") Then
                                    objectType = elmList.Attributes("ows_FSObjType").Value
                                Else
                                    If elmList.HasAttribute("ows_DocIcon") Then
                                        objectType = ";#0"
                                    Else
                                        objectType = ";#1"
                                    End If
                                End If
                                If elmList.HasAttribute("ows_ID") Then
                                    relativeUrlForField.ItemID = CInt(elmList.Attributes("ows_ID").Value)
                                End If
                                relativeUrlForField.RelativeUrl = relativeUrl
                                If objectType.EndsWith("#1") Then
                                    relativeUrlForField.UrlType = RequestManagement.RemoteObjectType.Folder
                                Else
                                    If Me.ParentList.BaseType = 1 Then
                                        relativeUrlForField.UrlType = RequestManagement.RemoteObjectType.File
                                    Else
                                        relativeUrlForField.UrlType = RequestManagement.RemoteObjectType.ListItem
                                    End If
                                End If
                            Catch ex As Exception
                                message = ex.Message
                            End Try
                            Exit For
                        Next
                    End If
                Else
                    message = "Unable to retrieve relative URL as field is not associated with any SharePoint list. [" & Me.DisplayName & "] [" & columnValue & "] "
                End If
            Catch ex As SoapException
                ' Same handling of SOAP faults as the list-returning overload: the Detail text is
                ' reported together with the field name and the value.
                message = ex.Detail.InnerText & " [" & Me.DisplayName & "] [" & columnValue & "] "
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPField", "GetRelativeUrlForColumnValue", message)
            Catch ex As Exception
                message = ex.Message & " [" & Me.DisplayName & "] [" & columnValue & "] "
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPField", "GetRelativeUrlForColumnValue", message)
            Finally
                ' Disposes the proxy whether the call succeeded, faulted or never started.
                If Not lists Is Nothing Then
                    lists.Dispose()
                    lists = Nothing
                End If
                doc = Nothing
                docFileRef = Nothing
                ndViewFields = Nothing
                ndQueryOptions = Nothing
                ndQuery = Nothing
                listItemResponse = Nothing
            End Try
            Return relativeUrlForField
        End Function

        ''' <summary>
        ''' Runs a caller-built SPQuery against the parent list and returns the first row as
        ''' RelativeUrlDetails. folderPath and scope shape the query options as in the overload
        ''' above. The field's own name and value are not used here; the field supplies only the
        ''' parent list and its web.
        ''' </summary>
        Friend Function GetRelativeUrlForQuery(ByVal query As SPQuery, ByVal folderPath As String, ByVal scope As SPViewScope, ByRef message As String) As RelativeUrlDetails
            Dim lists As Lists = Nothing
            Dim relativeUrlForField As New RelativeUrlDetails
            Dim doc As XmlDocument
            Dim docFileRef As XmlDocument
            Dim ndQuery As XmlNode
            Dim ndViewFields As XmlNode
            Dim ndQueryOptions As XmlNode
            Dim listItemResponse As XmlNode
            Try
                message = String.Empty
                Dim relativeUrl As String = String.Empty
                Dim objectType As String = String.Empty
                If Not ParentList Is Nothing Then
                    If ParentWeb.Version.Family = SPVersionFamily.SharePoint2003 Then
                        Throw New RemotingException("Equivalent SharePoint 2003 module yet to be implemented against this feature")
                    Else
                        doc = New XmlDocument
                        docFileRef = New XmlDocument()
                        ndQuery = doc.CreateElement("Query")
                        ' query.Query is inserted as raw CAML without encoding. It must be a
                        ' well-formed XML fragment, or InnerXml throws and the outer handler turns
                        ' the error into message.
                        ndQuery.InnerXml = query.Query
                        ndViewFields = doc.CreateElement("ViewFields")
                        ndViewFields.InnerXml = "<FieldRef Name='ID' /><FieldRef Name='FileRef' /><FieldRef Name='FSObjType' /><FieldRef Name='DocIcon' />"

                        ndQueryOptions = doc.CreateElement("QueryOptions")
                        Dim sbQueryOptions As StringBuilder = New StringBuilder()
                        ' The options are built in this order: IncludeMandatoryColumns, then an
                        ' optional Folder, then an optional ViewAttributes scope.
                        If String.IsNullOrEmpty(folderPath) Then
                            sbQueryOptions.Append("<IncludeMandatoryColumns>FALSE</IncludeMandatoryColumns>")
                        Else
                            sbQueryOptions.Append("<IncludeMandatoryColumns>FALSE</IncludeMandatoryColumns>" & "<Folder>" & HttpUtility.HtmlEncode(folderPath) & "</Folder>")
                        End If

                        If scope = SPViewScope.RecursiveAll Then
                            sbQueryOptions.Append("<ViewAttributes Scope=""RecursiveAll"" />")
                        ElseIf scope = SPViewScope.Recursive Then
                            sbQueryOptions.Append("<ViewAttributes Scope=""Recursive"" />")
                        ElseIf scope = SPViewScope.FilesOnly Then
                            sbQueryOptions.Append("<ViewAttributes Scope=""FilesOnly"" />")
                        End If
                        ndQueryOptions.InnerXml = sbQueryOptions.ToString()

                        lists = New Lists
                        lists.Url = Me.ParentList.ParentWeb.Url & "/_vti_bin/lists.asmx"
                        lists.Credentials = Me.ParentList.ParentWeb.RequestManager.Credentials
                        Me.ParentList.ParentWeb.RequestManager.AssociateCredentialConfiguration(lists, Me.ParentList.ParentWeb.Url)
                        ' Asks for a single row, and the loop below reads only that one.
                        listItemResponse = lists.GetListItems(Me.ParentList.ID.ToString(), Nothing, ndQuery, ndViewFields, "1", ndQueryOptions, Nothing)
                        docFileRef.LoadXml("<?xml version='1.0' encoding='utf-8' ?>" & listItemResponse.OuterXml)
                        Dim listItemData As XmlElement = docFileRef.DocumentElement("rs:data")
                        ' If the query matches nothing, the loop does not run and the default
                        ' RelativeUrlDetails is returned with an empty message.
                        For Each elmList As XmlElement In listItemData.ChildNodes
                            Try
                                If elmList.HasAttribute("ows_FileRef") Then
                                    relativeUrl = elmList.Attributes("ows_FileRef").Value
                                    relativeUrl = "/" & relativeUrl.Substring(relativeUrl.IndexOf("#") + 1)
                                End If
                                If elmList.HasAttribute("ows_FSObjType") Then
                                    objectType = elmList.Attributes("ows_FSObjType").Value
                                Else
                                    If elmList.HasAttribute("ows_DocIcon") Then
                                        objectType = ";#0"
                                    Else
                                        objectType = ";#1"
                                    End If
                                End If
                                If elmList.HasAttribute("ows_ID") Then
                                    relativeUrlForField.ItemID = CInt(elmList.Attributes("ows_ID").Value)
                                End If
                                relativeUrlForField.RelativeUrl = relativeUrl
                                If objectType.EndsWith("#1") Then
                                    relativeUrlForField.UrlType = RequestManagement.RemoteObjectType.Folder
                                Else
                                    If Me.ParentList.BaseType = 1 Then
                                        relativeUrlForField.UrlType = RequestManagement.RemoteObjectType.File
                                    Else
                                        relativeUrlForField.UrlType = RequestManagement.RemoteObjectType.ListItem
                                    End If
                                End If
                            Catch ex As Exception
                                message = ex.Message
                            End Try
                            Exit For
                        Next
                    End If
                Else
                    ' Errors from this overload name the query text instead of a field value,
                    ' because no value was supplied.
                    message = "Unable to retrieve relative URL as field is not associated with any SharePoint list. [" & query.Query & "]"
                End If
            Catch ex As SoapException
                ' The SOAP fault's Detail text is reported together with the CAML that caused it.
                message = ex.Detail.InnerText & " [" + query.Query & "]"
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPField", "GetRelativeUrlForQuery", message)
            Catch ex As Exception
                message = ex.Message & " [" & query.Query & "]"
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPField", "GetRelativeUrlForQuery", message)
            Finally
                ' Same cleanup as the other lookups: the proxy is disposed once it has been
                ' created.
                If Not lists Is Nothing Then
                    lists.Dispose()
                    lists = Nothing
                End If
                doc = Nothing
                docFileRef = Nothing
                ndViewFields = Nothing
                ndQueryOptions = Nothing
                ndQuery = Nothing
                listItemResponse = Nothing
            End Try
            Return relativeUrlForField
        End Function

        ''' <summary>
        ''' Same as the SPQuery overload, but takes the CAML as a string. It returns the first
        ''' matching row's URL, ID and type, or a default instance with message set on failure.
        ''' </summary>
        Friend Function GetRelativeUrlForQuery(ByVal query As String, ByVal folderPath As String, ByVal scope As SPViewScope, ByRef message As String) As RelativeUrlDetails
            Dim lists As Lists = Nothing
            Dim relativeUrlForField As New RelativeUrlDetails
            Dim doc As XmlDocument
            Dim docFileRef As XmlDocument
            Dim ndQuery As XmlNode
            Dim ndViewFields As XmlNode
            Dim ndQueryOptions As XmlNode
            Dim listItemResponse As XmlNode
            Try
                message = String.Empty
                Dim relativeUrl As String = String.Empty
                Dim objectType As String = String.Empty
                If Not ParentList Is Nothing Then
                    If ParentWeb.Version.Family = SPVersionFamily.SharePoint2003 Then
                        Throw New RemotingException("Equivalent SharePoint 2003 module yet to be implemented against this feature")
                    Else
                        doc = New XmlDocument
                        docFileRef = New XmlDocument()
                        ndQuery = doc.CreateElement("Query")
                        ' The string is used as the Query node's inner XML as it stands, so the
                        ' caller must supply well-formed CAML with any values already escaped.
                        ndQuery.InnerXml = query
                        ndViewFields = doc.CreateElement("ViewFields")
                        ndViewFields.InnerXml = "<FieldRef Name='ID' /><FieldRef Name='FileRef' /><FieldRef Name='FSObjType' /><FieldRef Name='DocIcon' />"

                        ndQueryOptions = doc.CreateElement("QueryOptions")
                        Dim sbQueryOptions As StringBuilder = New StringBuilder()
                        ' A missing or empty folderPath leaves out the Folder element, so the
                        ' search starts at the list root.
                        If String.IsNullOrEmpty(folderPath) Then
                            sbQueryOptions.Append("<IncludeMandatoryColumns>FALSE</IncludeMandatoryColumns>")
                        Else
                            sbQueryOptions.Append("<IncludeMandatoryColumns>FALSE</IncludeMandatoryColumns>" & "<Folder>" & HttpUtility.HtmlEncode(folderPath) & "</Folder>")
                        End If

                        If scope = SPViewScope.RecursiveAll Then
                            sbQueryOptions.Append("<ViewAttributes Scope=""RecursiveAll"" />")
                        ElseIf scope = SPViewScope.Recursive Then
                            sbQueryOptions.Append("<ViewAttributes Scope=""Recursive"" />")
                        ElseIf scope = SPViewScope.FilesOnly Then
                            sbQueryOptions.Append("<ViewAttributes Scope=""FilesOnly"" />")
                        End If
                        ndQueryOptions.InnerXml = sbQueryOptions.ToString()

                        lists = New Lists
                        lists.Url = Me.ParentList.ParentWeb.Url & "/_vti_bin/lists.asmx"
                        lists.Credentials = Me.ParentList.ParentWeb.RequestManager.Credentials
                        Me.ParentList.ParentWeb.RequestManager.AssociateCredentialConfiguration(lists, Me.ParentList.ParentWeb.Url)
                        ' A row limit of 1 is enough because the loop exits after the first row.
                        listItemResponse = lists.GetListItems(Me.ParentList.ID.ToString(), Nothing, ndQuery, ndViewFields, "1", ndQueryOptions, Nothing)
                        docFileRef.LoadXml("<?xml version='1.0' encoding='utf-8' ?>" & listItemResponse.OuterXml)
                        Dim listItemData As XmlElement = docFileRef.DocumentElement("rs:data")
                        ' Only the first row is parsed; a failure while parsing it sets message
                        ' and leaves the result partly filled.
                        For Each elmList As XmlElement In listItemData.ChildNodes
                            Try
                                If elmList.HasAttribute("ows_FileRef") Then
                                    relativeUrl = elmList.Attributes("ows_FileRef").Value
                                    relativeUrl = "/" & relativeUrl.Substring(relativeUrl.IndexOf("#") + 1)
                                End If
                                If elmList.HasAttribute("ows_FSObjType") Then
                                    objectType = elmList.Attributes("ows_FSObjType").Value
                                Else
                                    If elmList.HasAttribute("ows_DocIcon") Then
                                        objectType = ";#0"
                                    Else
                                        objectType = ";#1"
                                    End If
                                End If
                                If elmList.HasAttribute("ows_ID") Then
                                    relativeUrlForField.ItemID = CInt(elmList.Attributes("ows_ID").Value)
                                End If
                                relativeUrlForField.RelativeUrl = relativeUrl
                                If objectType.EndsWith("#1") Then
                                    relativeUrlForField.UrlType = RequestManagement.RemoteObjectType.Folder
                                Else
                                    If Me.ParentList.BaseType = 1 Then
                                        relativeUrlForField.UrlType = RequestManagement.RemoteObjectType.File
                                    Else
                                        relativeUrlForField.UrlType = RequestManagement.RemoteObjectType.ListItem
                                    End If
                                End If
                            Catch ex As Exception
                                message = ex.Message
                            End Try
                            Exit For
                        Next
                    End If
                Else
                    ' Without a parent list there is no list to query, so message records the
                    ' query text and the default result is returned.
                    message = "Unable to retrieve relative URL as field is not associated with any SharePoint list. [" & query & "]"
                End If
            Catch ex As SoapException
                ' Detail holds the server's explanation of the fault; it is combined with the
                ' query so the log shows what was sent.
                message = ex.Detail.InnerText & " [" & query & "]"
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPField", "GetRelativeUrlForQuery", message)
            Catch ex As Exception
                message = ex.Message & " [" & query & "]"
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPField", "GetRelativeUrlForQuery", message)
            Finally
                ' The proxy is released on every exit path, including when the query string was
                ' rejected before any call was made.
                If Not lists Is Nothing Then
                    lists.Dispose()
                    lists = Nothing
                End If
                doc = Nothing
                docFileRef = Nothing
                ndViewFields = Nothing
                ndQueryOptions = Nothing
                ndQuery = Nothing
                listItemResponse = Nothing
            End Try
            Return relativeUrlForField
        End Function
    End Class
End Namespace
