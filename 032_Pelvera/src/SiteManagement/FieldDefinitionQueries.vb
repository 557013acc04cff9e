' Resolves values against remote SharePoint lists and a term store for one field definition: it
' finds an item id by field value, matches managed metadata terms, and lists or reads list items
' by name. The item lookups share one pattern. They build query, view-field and query-option XML
' nodes and call GetListItems on a Lists web service proxy aimed at ListContext.Context.jlo with
' the site connection's credentials. They then read attributes from the rows under the response's
' data element. LookupItemId and ListFolderItems first consult a pending session's index when one
' exists, filling it through BeginCollect on a miss. The lookups report failures as text instead
' of throwing, and each term method hands its work to _taxonomy, returning Nothing when it is
' absent.
Imports System.Globalization
Imports System.Text
Imports System.Web
Imports System.Web.Services.Protocols
Imports System.Xml
Imports SiteManagement.Resources2
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.ListManagement
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.SharePoint.Remoting.Schema
Imports Pelvera.Windows.Application.Logging

Namespace SiteManagement

    Partial Public Class FieldDefinition
        Implements ICloneable, App.SharePointSync.IRemoteObject, ICopyable(Of FieldDefinition, FieldCreateSchema, FieldCreateSchema)

#Region "Methods"

        ''' <summary>
        ''' Finds the id of the list item whose field holds the given value
        ''' </summary>
        ''' <param name="fieldValue">The value to look up</param>
        ''' <param name="itemId">Receives the id of the matching item</param>
        ''' <returns>Returns blank string if the lookup succeeds. Otherwise it returns the failure reason</returns>
        Public Function LookupItemId(ByVal fieldValue As String, ByRef itemId As String) As String
            ' The return value is the error text and is empty on success. An empty return does not
            ' by itself mean a match, because itemId keeps its starting MessageStrings.eds() value
            ' when no row or index entry is found.
            Dim errorMessage As String
            Dim encodedValue As String
            Dim listService As Lists = Nothing
            errorMessage = String.Empty
            encodedValue = String.Empty
            ' itemId starts at the MessageStrings.eds() value, which the index branch compares
            ' against to detect a miss and which callers receive when nothing matches.
            itemId = MessageStrings.eds()
            Dim queryNode, queryOptionsNode As XmlNode
            Dim requestDoc, responseDoc As XmlDocument
            Dim resultNode, viewFieldsNode As XmlNode
            Try
                ' Without both the field's guid text and its internal name there is nothing to
                ' query, so no request is made and only the error text is set.
                If String.IsNullOrEmpty(FieldGuidText) OrElse String.IsNullOrEmpty(InternalFieldName) Then
                    errorMessage = String.Concat(MessageStrings.jxa(), DisplayName2, MessageStrings.hqm(), fieldValue, MessageStrings.hqs())
                ElseIf IsEligibleForVersioning AndAlso PendingSession IsNot Nothing AndAlso PendingSession.IndexExists Then
                    ' Index path: when the field is eligible for versioning and the pending
                    ' session already has an index, the value is resolved locally instead of
                    ' through a web request.
                    itemId = PendingSession.LookupFileValue(fieldValue)
                    ' A miss is detected by comparing with the starting value. BeginCollect is
                    ' then called for this value and the lookup is repeated once, and whatever
                    ' that second lookup returns becomes itemId.
                    If itemId = MessageStrings.eds() Then
                        PendingSession.BeginCollect(fieldValue)
                        itemId = PendingSession.LookupFileValue(fieldValue)
                    End If
                ElseIf Site.jmb.jkm >= 0 Then
                    ' Remote path, taken when Site.jmb.jkm is zero or more; the request and
                    ' response documents are created fresh on each call.
                    requestDoc = New XmlDocument()
                    responseDoc = New XmlDocument()
                    ' The value is HTML-encoded because it is spliced into XML markup; a raw '<'
                    ' or '&' would otherwise break the InnerXml parse below.
                    encodedValue = HttpUtility.HtmlEncode(fieldValue)
                    queryNode = requestDoc.CreateElement(MessageStrings.goo())
                    ' When the parent item's TypeName equals MessageStrings.eta(), the value is
                    ' treated as a date. It is parsed with the culture of the owning list's
                    ' LocaleId and rewritten in the MessageStrings.eib() format, so the query gets
                    ' one fixed layout; for example, under a day-first locale '03/04' is read as 3
                    ' April before reformatting.
                    If ParentItem IsNot Nothing AndAlso ParentItem.TypeName = MessageStrings.eta() Then
                        Try
                            Dim dateValue As DateTime = DateTime.Now
                            ' The CultureInfo constructor throws for an unsupported LocaleId,
                            ' which lands in the Catch below.
                            Dim culture As New CultureInfo(_ownerList.LocaleId)
                            DateTime.TryParse(fieldValue, culture, DateTimeStyles.None, dateValue)
                            ' The date query joins field name and value with MessageStrings.hrn(),
                            ' where the text query uses hgl(), so the two query shapes differ in
                            ' that fragment.
                            queryNode.InnerXml = String.Concat(MessageStrings.hqk(), InternalFieldName, MessageStrings.hrn(), dateValue.ToString(MessageStrings.eib()), MessageStrings.ggn())
                        Catch ex As Exception
                            ' A failure here is logged and rethrown, so no request is sent.
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.hqn(), MessageStrings.hpl(), New Object() {MessageStrings.hro(), encodedValue, ex.Message})
                            ' The rethrow reaches this method's outer Catch, which turns it into
                            ' the returned error text, so callers still get a string and not an
                            ' exception.
                            Throw
                        End Try
                    Else
                        queryNode.InnerXml = String.Concat(MessageStrings.hqk(), InternalFieldName, MessageStrings.hgl(), encodedValue, MessageStrings.ggn())
                    End If

                    ' View fields and query options are fixed MessageStrings fragments; only the
                    ' query depends on the looked-up value.
                    viewFieldsNode = requestDoc.CreateElement(MessageStrings.got())
                    viewFieldsNode.InnerXml = MessageStrings.hfv()
                    queryOptionsNode = requestDoc.CreateElement(MessageStrings.gkx())
                    queryOptionsNode.InnerXml = MessageStrings.hql()

                    ' The proxy is created only on this path. Its URL is the context's jlo plus a
                    ' fixed suffix, credential configuration is associated after Credentials are
                    ' set, and the Finally block disposes it.
                    listService = New Lists()
                    listService.Url = String.Concat(ListContext.Context.jlo, MessageStrings.ή())
                    listService.Credentials = ListContext.Context.SiteConnection.Kvmqi
                    ListContext.Context.SiteConnection.AssociateCredentialConfiguration(listService, ListContext.Context.jlo)

                    ' FieldGuidText goes in the list-name position, so this searches the list
                    ' named by that text rather than ListContext; MessageStrings.jwe() fills the
                    ' row-limit position.
                    resultNode = listService.GetListItems(FieldGuidText, Nothing, queryNode, viewFieldsNode, MessageStrings.jwe(), queryOptionsNode, Nothing)
                    ' The result node's outer XML is prefixed with MessageStrings.hfw() and
                    ' reparsed into its own document, so that DocumentElement can be indexed by
                    ' child name below.
                    responseDoc.LoadXml(String.Concat(MessageStrings.hfw(), resultNode.OuterXml))

                    ' Only the first row is read: its gks() attribute becomes itemId and the loop
                    ' exits. With no rows, itemId keeps its starting value and the returned text
                    ' stays empty.
                    Dim dataElement As XmlElement = responseDoc.DocumentElement(MessageStrings.hfx())
                    For Each row As XmlElement In dataElement.ChildNodes
                        itemId = row.Attributes(MessageStrings.gks()).Value
                        Exit For
                    Next
                Else
                    ' Path taken when Site.jmb.jkm is negative. The same query text, with the same
                    ' date handling, is built as a plain string and passed with Site and
                    ' FieldGuidText to Site.SiteConnection.iwu.ug, whose return becomes itemId.
                    Dim queryText As String = String.Empty
                    encodedValue = HttpUtility.HtmlEncode(fieldValue)
                    If ParentItem IsNot Nothing AndAlso ParentItem.TypeName = MessageStrings.eta() Then
                        Try
                            Dim dateValue As DateTime = DateTime.Now
                            Dim culture As New CultureInfo(_ownerList.LocaleId)
                            DateTime.TryParse(fieldValue, culture, DateTimeStyles.None, dateValue)
                            queryText = String.Concat(MessageStrings.hqk(), InternalFieldName, MessageStrings.hrn(), dateValue.ToString(MessageStrings.eib()), MessageStrings.ggn())
                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.hqn(), MessageStrings.hpl(), New Object() {MessageStrings.hro(), encodedValue, ex.Message})
                            Throw
                        End Try
                    Else
                        queryText = String.Concat(MessageStrings.hqk(), InternalFieldName, MessageStrings.hgl(), encodedValue, MessageStrings.ggn())
                    End If

                    itemId = Site.SiteConnection.iwu.ug(Site, FieldGuidText, queryText)
                End If

            Catch ex As SoapException
                ' A SOAP fault carries the server's reason in Detail, so its inner text leads the
                ' message, followed by the field's display name and the value. The general Catch
                ' uses ex.Message in the same layout.
                errorMessage = String.Concat(ex.Detail.InnerText, MessageStrings.fyw(), DisplayName2, MessageStrings.hqm(), fieldValue, MessageStrings.egb())
                ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.hqn(), MessageStrings.hpl(), errorMessage)
            Catch ex As Exception
                errorMessage = String.Concat(ex.Message, MessageStrings.fyw(), DisplayName2, MessageStrings.hqm(), fieldValue, MessageStrings.egb())
                ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.hqn(), MessageStrings.hpl(), errorMessage)
            Finally
                ' This runs on success and failure alike. listService stays Nothing on the index
                ' and fallback paths, which is why it is checked first.
                If listService IsNot Nothing Then
                    listService.Dispose()
                    listService = Nothing
                End If
                requestDoc = Nothing
                responseDoc = Nothing
                viewFieldsNode = Nothing
                queryOptionsNode = Nothing
                queryNode = Nothing
                resultNode = Nothing
            End Try

            Return errorMessage
        End Function

        ''' <summary>
        ''' Finds the managed metadata term that matches the given text
        ''' </summary>
        Public Function FindTerm(ByVal termText As String) As FieldSchemaReader.FieldSetting
            ' Before any search, the ampersand (code 38) and double quote (code 34) are replaced
            ' by their full-width forms (65286 and 65282), so the text sent to the term store
            ' contains neither character. termText must not be Nothing, since Replace runs before
            ' the blank check.
            Dim fullWidthQuote, fullWidthAmpersand As Char
            Dim ampersand As Char = Convert.ToChar(38)
            fullWidthAmpersand = Convert.ToChar(65286)
            Dim quote As Char = Convert.ToChar(34)
            fullWidthQuote = Convert.ToChar(65282)
            termText = termText.Replace(ampersand, fullWidthAmpersand)
            termText = termText.Replace(quote, fullWidthQuote)

            ' With no _taxonomy, or blank or whitespace text, no search runs and Nothing is
            ' returned.
            If _taxonomy IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(termText) Then
                Dim searchType As TaxonomyServiceSearchType = TaxonomyServiceSearchType.SearchByLabel
                ' Text containing the MessageStrings.Ѕ() separator is searched as an absolute term
                ' path; any other text is searched as a label.
                If termText.IndexOf(MessageStrings.Ѕ()) >= 0 Then
                    searchType = TaxonomyServiceSearchType.SearchByAbsoluteTermPath
                Else
                    searchType = TaxonomyServiceSearchType.SearchByLabel
                End If

                ' Each successful TryResolveTerm returns _taxonomy.PrimarySetting at once, so the
                ' first variant that resolves wins and later ones are not tried.
                If _taxonomy.TryResolveTerm(termText, searchType) Then
                    Return _taxonomy.PrimarySetting
                End If

                ' If the taxonomy is loaded, a failed first try leads to a reset and a retry with
                ' the same text, then to retries with shorter paths.
                If _taxonomy.IsLoaded Then
                    _taxonomy.Reset()
                    If _taxonomy.TryResolveTerm(termText, searchType) Then
                        Return _taxonomy.PrimarySetting
                    End If
                    If searchType = TaxonomyServiceSearchType.SearchByAbsoluteTermPath Then
                        ' Cutting through the first separator drops the leading path segment:
                        ' A<sep>B<sep>C becomes B<sep>C, and then C on the next cut. With no
                        ' separator left, IndexOf returns -1, so Substring(0) leaves the text
                        ' unchanged.
                        termText = termText.Substring(termText.IndexOf(MessageStrings.Ѕ()) + 1)
                    End If
                    ' For a label search the text is unchanged, so this repeats the same lookup
                    ' once more.
                    If _taxonomy.TryResolveTerm(termText, searchType) Then
                        Return _taxonomy.PrimarySetting
                    End If
                    If searchType = TaxonomyServiceSearchType.SearchByAbsoluteTermPath Then
                        termText = termText.Substring(termText.IndexOf(MessageStrings.Ѕ()) + 1)
                        If _taxonomy.TryResolveTerm(termText, searchType) Then
                            Return _taxonomy.PrimarySetting
                        End If
                    End If
                ElseIf searchType = TaxonomyServiceSearchType.SearchByAbsoluteTermPath Then
                    ' When the taxonomy is not loaded there is no reset. The path is shortened
                    ' once and then again with the same trimming, so A<sep>B<sep>C is tried as
                    ' B<sep>C and then as C.
                    termText = termText.Substring(termText.IndexOf(MessageStrings.Ѕ()) + 1)
                    If _taxonomy.TryResolveTerm(termText, searchType) Then
                        Return _taxonomy.PrimarySetting
                    End If
                    termText = termText.Substring(termText.IndexOf(MessageStrings.Ѕ()) + 1)
                    If _taxonomy.TryResolveTerm(termText, searchType) Then
                        Return _taxonomy.PrimarySetting
                    End If
                End If
            End If

            ' Reached when every attempt fails or when the guards at the top were not met.
            Return Nothing
        End Function

        ''' <summary>
        ''' Finds all managed metadata terms that match the given text
        ''' </summary>
        Public Function FindTerms(ByVal termText As String) As List(Of FieldSchemaReader.FieldSetting)
            ' Matches come back as the taxonomy's AllSettings only when TryLoadTermMatches
            ' succeeds; a failure, blank text or no taxonomy all give Nothing. Unlike FindTerm, no
            ' character replacement or path trimming is applied.
            If _taxonomy IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(termText) AndAlso _taxonomy.TryLoadTermMatches(termText) Then
                Return _taxonomy.AllSettings
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Returns _taxonomy.FindTermPath's result for the text and term set id unchanged, or
        ''' Nothing when there is no taxonomy.
        ''' </summary>
        Public Function ResolveTermValue(ByVal termText As String, ByVal termSetId As String) As String
            If _taxonomy IsNot Nothing Then
                Return _taxonomy.FindTermPath(termText, termSetId)
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' termNote is filled by _taxonomy.BuildTermPath. Without a taxonomy it keeps the caller's
        ''' value and Nothing is returned.
        ''' </summary>
        Public Function ResolveTermNote(ByVal termText As String, ByVal termSetId As String, ByRef termNote As String) As String
            If _taxonomy IsNot Nothing Then
                Return _taxonomy.BuildTermPath(termText, termSetId, termNote)
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Passes the text to _taxonomy.LookupTermValue with no preprocessing, returning Nothing
        ''' when there is no taxonomy.
        ''' </summary>
        Public Function ResolveTermPath(ByVal termText As String) As String
            If _taxonomy IsNot Nothing Then
                Return _taxonomy.LookupTermValue(termText)
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Makes the same call as FindTermByKey, except that the group argument is Guid.Empty's
        ''' text and not a caller-supplied id.
        ''' </summary>
        Public Function FindTermById(ByVal termName As String, ByVal termSetId As String) As FieldSchemaReader.FieldSetting
            Dim result As FieldSchemaReader.FieldSetting = Nothing
            If _taxonomy IsNot Nothing Then
                Return _taxonomy.CreateTermsByPath(Guid.Empty.ToString(), termSetId, termName)
            End If
            Return result
        End Function

        ''' <summary>
        ''' Returns whatever CreateTermsByPath builds for the group, term set and name, or Nothing
        ''' when there is no taxonomy.
        ''' </summary>
        Public Function FindTermByKey(ByVal groupId As String, ByVal termSetId As String, ByVal termName As String) As FieldSchemaReader.FieldSetting
            If _taxonomy IsNot Nothing Then
                Return _taxonomy.CreateTermsByPath(groupId, termSetId, termName)
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Lists the items of the folder that match the given name
        ''' </summary>
        ''' <param name="folderName">The name to look up</param>
        ''' <param name="folderUrl">The folder to search in. Blank searches the list root</param>
        ''' <param name="errorMessage">Receives the failure reason, if any</param>
        Friend Function ListFolderItems(ByVal folderName As String, ByVal folderUrl As String, ByRef errorMessage As String) As List(Of ListItemInfo)
            ' The list is returned even on failure, so callers must check errorMessage. A failure
            ' before any row is read gives an empty list, and a failure on one row still keeps the
            ' other rows read.
            Dim encodedName As String
            Dim itemInfo As ListItemInfo
            Dim items As List(Of ListItemInfo)
            Dim objectTypeText As String
            Dim listService As Lists = Nothing
            encodedName = String.Empty
            itemInfo = New ListItemInfo()
            items = New List(Of ListItemInfo)
            Dim queryNode, queryOptionsNode As XmlNode
            Dim objectName As String
            Dim requestDoc, responseDoc As XmlDocument
            Dim resultNode, viewFieldsNode As XmlNode
            Try
                ' errorMessage is cleared inside Try, so a stale caller value does not survive a
                ' successful call.
                errorMessage = String.Empty
                objectName = String.Empty
                objectTypeText = String.Empty

                ' Without a ListContext there is no list to query: the list stays empty and only
                ' the error text is set.
                If ListContext IsNot Nothing Then
                    ' The SharePoint2003 version family is rejected by throwing, and the general
                    ' Catch below turns that into errorMessage.
                    If Site.jmb.jkm = SPVersionFamily.SharePoint2003 Then
                        Throw New SharePointException(MessageStrings.hfz())
                    End If

                    ' Index path: when HasVersionGap is set and the pending copy session has an
                    ' index, the name is resolved locally and no web request is made.
                    If HasVersionGap AndAlso PendingCopySession IsNot Nothing AndAlso PendingCopySession.IndexExists Then
                        itemInfo = PendingCopySession.LookupIndexedItem(folderName)
                        Dim notIndexed As Boolean = False
                        ' An empty ObjectName, or any exception while reading it, counts as not
                        ' indexed; such an exception is logged and not returned.
                        Try
                            notIndexed = itemInfo.ObjectName = String.Empty
                        Catch ex As Exception
                            notIndexed = True
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.hqn(), MessageStrings.hrg(), New Object() {MessageStrings.hrh(), ex.Message})
                        End Try
                        Try
                            ' On a miss the session collects for this name and is asked again, and
                            ' the second result is added as it is. This path adds at most one
                            ' item, and its failures are only logged, so errorMessage stays empty.
                            If notIndexed Then
                                PendingCopySession.BeginCollect(folderName)
                                itemInfo = PendingCopySession.LookupIndexedItem(folderName)
                                items.Add(itemInfo)
                            Else
                                items.Add(itemInfo)
                            End If
                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.hqn(), MessageStrings.hrg(), ex.Message)
                        End Try
                    Else
                        requestDoc = New XmlDocument()
                        responseDoc = New XmlDocument()

                        ' The comparison operator depends on where the MessageStrings.fta() marker
                        ' sits: at both ends it is fsc(), at the end only it is fsb(), otherwise
                        ' frr(). For example <m>Report<m> uses fsc(), Report<m> uses fsb(), and
                        ' <m>Report uses frr().
                        Dim compareOperator As String = MessageStrings.frr()
                        If folderName.StartsWith(MessageStrings.fta()) And folderName.EndsWith(MessageStrings.fta()) Then
                            compareOperator = MessageStrings.fsc()
                        ElseIf folderName.EndsWith(MessageStrings.fta()) Then
                            compareOperator = MessageStrings.fsb()
                        Else
                            compareOperator = MessageStrings.frr()
                        End If
                        ' Every marker is then removed, including any in the middle, so the match
                        ' style is carried only by the chosen operator.
                        folderName = folderName.Replace(MessageStrings.fta(), "")
                        encodedName = HttpUtility.HtmlEncode(folderName)

                        queryNode = requestDoc.CreateElement(MessageStrings.goo())
                        ' The operator appears in both the opening and closing query fragments,
                        ' and the field's Name is the field compared.
                        queryNode.InnerXml = String.Concat(MessageStrings.hri(), compareOperator, MessageStrings.hrj(), Name, MessageStrings.hgl(), encodedName, MessageStrings.hrk(), compareOperator, MessageStrings.hrl())
                        viewFieldsNode = requestDoc.CreateElement(MessageStrings.got())
                        viewFieldsNode.InnerXml = MessageStrings.hga()
                        queryOptionsNode = requestDoc.CreateElement(MessageStrings.gkx())
                        ' A blank folderUrl searches the list root. Otherwise folderUrl is
                        ' HTML-encoded and inserted into the options.
                        If String.IsNullOrEmpty(folderUrl) Then
                            queryOptionsNode.InnerXml = MessageStrings.hql()
                        Else
                            queryOptionsNode.InnerXml = String.Concat(MessageStrings.hrm(), HttpUtility.HtmlEncode(folderUrl), MessageStrings.hfu())
                        End If

                        listService = New Lists()
                        listService.Url = String.Concat(ListContext.Context.jlo, MessageStrings.ή())
                        listService.Credentials = ListContext.Context.SiteConnection.Kvmqi
                        ListContext.Context.SiteConnection.AssociateCredentialConfiguration(listService, ListContext.Context.jlo)

                        ' Unlike LookupItemId, this queries ListContext.ListId and uses
                        ' MessageStrings.gkq() in the row-limit position.
                        resultNode = listService.GetListItems(ListContext.ListId.ToString(), Nothing, queryNode, viewFieldsNode, MessageStrings.gkq(), queryOptionsNode, Nothing)
                        responseDoc.LoadXml(String.Concat(MessageStrings.hfw(), resultNode.OuterXml))

                        Dim dataElement As XmlElement = responseDoc.DocumentElement(MessageStrings.hfx())
                        ' Each row has its own Try, so a bad row sets errorMessage and the loop
                        ' goes on; errorMessage keeps only the last such failure.
                        For Each row As XmlElement In dataElement.ChildNodes
                            Try
                                If row.HasAttribute(MessageStrings.gxm()) Then
                                    objectName = row.Attributes(MessageStrings.gxm()).Value
                                    ' The object name keeps only the text after the first
                                    ' MessageStrings.edz(), prefixed with MessageStrings.Ψ(). If
                                    ' edz() is absent, IndexOf gives -1 and the whole value is
                                    ' kept.
                                    objectName = String.Concat(MessageStrings.Ψ(), objectName.Substring(objectName.IndexOf(MessageStrings.edz()) + 1))
                                End If

                                ' The type text comes from ggw() when that attribute is present;
                                ' otherwise ggx()'s presence selects ggy(), and ggz() is the
                                ' default.
                                If row.HasAttribute(MessageStrings.ggw()) Then
                                    objectTypeText = row.Attributes(MessageStrings.ggw()).Value
                                ElseIf row.HasAttribute(MessageStrings.ggx()) Then
                                    objectTypeText = MessageStrings.ggy()
                                Else
                                    objectTypeText = MessageStrings.ggz()
                                End If

                                itemInfo = New ListItemInfo()
                                If row.HasAttribute(MessageStrings.gks()) Then
                                    ' CInt throws on a non-numeric id. The row's Catch records the
                                    ' error, and that row is not added.
                                    itemInfo.Id = CInt(row.Attributes(MessageStrings.gks()).Value)
                                End If
                                itemInfo.ObjectName = objectName

                                ' A type text ending in MessageStrings.gha() marks a folder.
                                ' Otherwise, a list whose BaseType is 1 yields files and any other
                                ' base type yields list items.
                                If objectTypeText.EndsWith(MessageStrings.gha()) Then
                                    itemInfo.ObjectType = RemoteObjectType.Folder
                                ElseIf ListContext.BaseType = 1 Then
                                    itemInfo.ObjectType = RemoteObjectType.File
                                Else
                                    itemInfo.ObjectType = RemoteObjectType.ListItem
                                End If

                                items.Add(itemInfo)
                            Catch ex As Exception
                                errorMessage = ex.Message
                            End Try
                        Next
                    End If
                Else
                    errorMessage = String.Concat(MessageStrings.hgg(), DisplayName2, MessageStrings.hqm(), folderName, MessageStrings.egb())
                End If

            Catch ex As SoapException
                ' Same message layout as LookupItemId, but logged under MessageStrings.hpk().
                errorMessage = String.Concat(ex.Detail.InnerText, MessageStrings.fyw(), DisplayName2, MessageStrings.hqm(), folderName, MessageStrings.egb())
                ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.hqn(), MessageStrings.hpk(), errorMessage)
            Catch ex As Exception
                errorMessage = String.Concat(ex.Message, MessageStrings.fyw(), DisplayName2, MessageStrings.hqm(), folderName, MessageStrings.egb())
                ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.hqn(), MessageStrings.hpk(), errorMessage)
            Finally
                If listService IsNot Nothing Then
                    listService.Dispose()
                    listService = Nothing
                End If
                requestDoc = Nothing
                responseDoc = Nothing
                viewFieldsNode = Nothing
                queryOptionsNode = Nothing
                queryNode = Nothing
                resultNode = Nothing
            End Try

            Return items
        End Function

        ''' <summary>
        ''' Reads the first item of the folder that matches the given name
        ''' </summary>
        ''' <param name="itemName">The name to look up</param>
        ''' <param name="folderUrl">The folder to search in. Blank searches the list root</param>
        ''' <param name="viewScope">The scope of the search</param>
        ''' <param name="errorMessage">Receives the failure reason, if any</param>
        Friend Function ReadFolderItem(ByVal itemName As String, ByVal folderUrl As String, ByVal viewScope As SPViewScope, ByRef errorMessage As String) As ListItemInfo
            ' Returns a ListItemInfo and never Nothing. When no row matches, or no query runs, the
            ' caller gets the blank instance created here and must use errorMessage and its fields
            ' to detect a miss.
            Dim encodedName As String
            Dim itemInfo As ListItemInfo
            Dim objectTypeText As String
            Dim listService As Lists = Nothing
            encodedName = String.Empty
            itemInfo = New ListItemInfo()
            Dim queryNode, queryOptionsNode As XmlNode
            Dim objectName As String
            Dim requestDoc, responseDoc As XmlDocument
            Dim resultNode, viewFieldsNode As XmlNode
            Try
                errorMessage = String.Empty
                objectName = String.Empty
                objectTypeText = String.Empty

                If ListContext IsNot Nothing Then
                    ' Same version-family rejection as ListFolderItems. There is no index path
                    ' here, so each call that passes this check goes to the web service.
                    If Site.jmb.jkm = SPVersionFamily.SharePoint2003 Then
                        Throw New SharePointException(MessageStrings.hfz())
                    End If

                    requestDoc = New XmlDocument()
                    responseDoc = New XmlDocument()
                    encodedName = HttpUtility.HtmlEncode(itemName)

                    queryNode = requestDoc.CreateElement(MessageStrings.goo())
                    ' The name is matched with the fixed hgl() comparison; there is no
                    ' marker-based operator choice as in ListFolderItems.
                    queryNode.InnerXml = String.Concat(MessageStrings.hqk(), Name, MessageStrings.hgl(), encodedName, MessageStrings.ggn())
                    viewFieldsNode = requestDoc.CreateElement(MessageStrings.got())
                    viewFieldsNode.InnerXml = MessageStrings.hga()
                    queryOptionsNode = requestDoc.CreateElement(MessageStrings.gkx())

                    ' Query options are built in two parts, folder then scope. A blank folderUrl
                    ' appends hgb(); otherwise the encoded folder URL is placed between hgc() and
                    ' hfu().
                    Dim queryOptions As New StringBuilder()
                    If String.IsNullOrEmpty(folderUrl) Then
                        queryOptions.Append(MessageStrings.hgb())
                    Else
                        queryOptions.Append(String.Concat(MessageStrings.hgc(), HttpUtility.HtmlEncode(folderUrl), MessageStrings.hfu()))
                    End If
                    ' RecursiveAll, Recursive and FilesOnly each append their own fragment. Any
                    ' other scope appends nothing, leaving only the folder part.
                    If viewScope = SPViewScope.RecursiveAll Then
                        queryOptions.Append(MessageStrings.hgd())
                    ElseIf viewScope = SPViewScope.Recursive Then
                        queryOptions.Append(MessageStrings.hge())
                    ElseIf viewScope = SPViewScope.FilesOnly Then
                        queryOptions.Append(MessageStrings.hgf())
                    End If
                    queryOptionsNode.InnerXml = queryOptions.ToString()

                    listService = New Lists()
                    listService.Url = String.Concat(ListContext.Context.jlo, MessageStrings.ή())
                    listService.Credentials = ListContext.Context.SiteConnection.Kvmqi
                    ListContext.Context.SiteConnection.AssociateCredentialConfiguration(listService, ListContext.Context.jlo)

                    ' MessageStrings.jwe() fills the row-limit position, as in LookupItemId.
                    resultNode = listService.GetListItems(ListContext.ListId.ToString(), Nothing, queryNode, viewFieldsNode, MessageStrings.jwe(), queryOptionsNode, Nothing)
                    responseDoc.LoadXml(String.Concat(MessageStrings.hfw(), resultNode.OuterXml))

                    Dim dataElement As XmlElement = responseDoc.DocumentElement(MessageStrings.hfx())
                    ' The loop body runs at most once because Exit For follows the Try. Only the
                    ' first row fills itemInfo, and a failure on that row ends the loop with its
                    ' message.
                    For Each row As XmlElement In dataElement.ChildNodes
                        Try
                            If row.HasAttribute(MessageStrings.gxm()) Then
                                objectName = row.Attributes(MessageStrings.gxm()).Value
                                objectName = String.Concat(MessageStrings.Ψ(), objectName.Substring(objectName.IndexOf(MessageStrings.edz()) + 1))
                            End If

                            If row.HasAttribute(MessageStrings.ggw()) Then
                                objectTypeText = row.Attributes(MessageStrings.ggw()).Value
                            ElseIf row.HasAttribute(MessageStrings.ggx()) Then
                                objectTypeText = MessageStrings.ggy()
                            Else
                                objectTypeText = MessageStrings.ggz()
                            End If

                            ' Fields are written onto the instance returned to the caller, so a
                            ' row without gks() leaves Id as it was constructed.
                            If row.HasAttribute(MessageStrings.gks()) Then
                                itemInfo.Id = CInt(row.Attributes(MessageStrings.gks()).Value)
                            End If
                            itemInfo.ObjectName = objectName

                            If objectTypeText.EndsWith(MessageStrings.gha()) Then
                                itemInfo.ObjectType = RemoteObjectType.Folder
                            ElseIf ListContext.BaseType = 1 Then
                                itemInfo.ObjectType = RemoteObjectType.File
                            Else
                                itemInfo.ObjectType = RemoteObjectType.ListItem
                            End If
                        Catch ex As Exception
                            errorMessage = ex.Message
                        End Try
                        Exit For
                    Next
                Else
                    errorMessage = String.Concat(MessageStrings.hgg(), DisplayName2, MessageStrings.hqm(), itemName, MessageStrings.egb())
                End If

            Catch ex As SoapException
                errorMessage = String.Concat(ex.Detail.InnerText, MessageStrings.fyw(), DisplayName2, MessageStrings.hqm(), itemName, MessageStrings.egb())
                ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.hqn(), MessageStrings.hpk(), errorMessage)
            Catch ex As Exception
                errorMessage = String.Concat(ex.Message, MessageStrings.fyw(), DisplayName2, MessageStrings.hqm(), itemName, MessageStrings.egb())
                ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.hqn(), MessageStrings.hpk(), errorMessage)
            Finally
                If listService IsNot Nothing Then
                    listService.Dispose()
                    listService = Nothing
                End If
                requestDoc = Nothing
                responseDoc = Nothing
                viewFieldsNode = Nothing
                queryOptionsNode = Nothing
                queryNode = Nothing
                resultNode = Nothing
            End Try

            Return itemInfo
        End Function

#End Region

    End Class

End Namespace
