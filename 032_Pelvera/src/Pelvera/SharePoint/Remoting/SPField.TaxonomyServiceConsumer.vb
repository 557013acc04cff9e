' Nested consumer that works against the SharePoint taxonomy web service for one field: it
' searches cached term-store XML by label prefix, creates chains of new terms through AddTerms,
' and resolves term labels into pipe-separated paths. Each method reparses a service response or
' cached XML string with XPathDocument and filters it by the field's TermSetID through the
' fennodex comparison functions. From a matched TM or TL node it walks up two parents to the
' enclosing T element. That T element's OuterXml is passed to GetTermLabel or GetTermsByGuidSearch
' as a standalone document, so their absolute paths start at /T. SearchTerms fills the list that
' ValueCollectionFieldTerms exposes, and ResetGetTaxonomySiteCollectionStore clears the cached XML
' that SearchTerms reads.
Imports System.IO
Imports System.Xml
Imports System.Xml.XPath

Imports Pelvera.Windows.Application.Data
Imports Pelvera.SharePoint.Remoting.Schema
Imports Pelvera.SharePoint.Remoting.RequestManagement

Imports Pelvera.Windows.Application.Logging

Imports Pelvera.SharePoint.Remoting.TaxonomyManagement

Namespace Pelvera.SharePoint.Remoting
Partial Public Class SPField
    Implements ICloneable, _
               IRemoteObject, _
               ICopyable(Of SPField, FieldCreateSchema, FieldCreateSchema)

    Partial Public Class TaxonomyServiceConsumer

        ''' <summary>
        ''' Result record for one matched term. GetTermsByGuidSearch puts the TL a32 label text into
        ''' TermLabel, the T element's a9 attribute into TermGuid, and the pipe-joined a40 path plus
        ''' label into TermPath.
        ''' </summary>
        Public Class TermDetails
            Public TermLabel As String
            Public TermGuid As String
            Public TermPath As String

            Friend Sub New(ByVal label As String, ByVal guid As String, ByVal path As String)
                TermLabel = label
                TermGuid = guid
                TermPath = path
            End Sub
        End Class

        ''' <summary>
        ''' Supplies TermSetID for every XPath filter, TermStoreGuid and TermSetGuid for AddTerms,
        ''' and ParentWeb as the fallback service host.
        ''' </summary>
        Private SpecifiedField As SPField
        ''' <summary>
        ''' When Nothing, AddTaxonomyTerm and the two-argument GetTermByLabelSearch build the
        ''' service URL from SpecifiedField.ParentWeb. The three-argument overload always reads it,
        ''' and both lookup overloads read MaxTaxonomyCollectionResultSize from it.
        ''' </summary>
        Private RelatedList As SPList
        ''' <summary>
        ''' Holds XML text rather than a path: SearchTerms parses it as a document under
        ''' /Container/TermStore. An empty value means the store has not been loaded.
        ''' </summary>
        Private TaxonomySiteCollectionRootFullPath As String
        ''' <summary>
        ''' SearchTerms reloads the store only while this is False and the cached XML is empty.
        ''' </summary>
        Private ValueCollectionFieldDetailsRetrieved As Boolean
        Private SingleValueFieldTermDetails As TermDetails
        ''' <summary>
        ''' Rebuilt by every SearchTerms call, and left as Nothing after no match, a missing store,
        ''' or a failure.
        ''' </summary>
        Private ValueCollectionFieldTermDetails As List(Of TermDetails)
        Private _IsValidTaxonomyField As Boolean

        ''' <summary>
        ''' Finds the first TM node under resultXmlNodeXPath whose a24 matches termSetID and, in
        ''' path mode, whose a40 matches searchTermPath. Builds a TermDetails from it, or returns
        ''' Nothing when nothing matches or parsing fails.
        ''' </summary>
        Private Function GetTermsByGuidSearch(ByVal resultXml As String, _
                                              ByVal resultXmlNodeXPath As String, _
                                              ByVal termPath As String, _
                                              ByVal searchTermPath As String, _
                                              ByVal searchType As TaxonomyServiceSearchType, _
                                              ByVal termSetID As String) As TermDetails

            Dim foundTerm As TermDetails = Nothing
            Try
                If (Not (String.IsNullOrEmpty(resultXml))) Then
                    ' Or evaluates both sides. In SearchByAbsoluteTermPath mode the a40 clause is
                    ' added even when searchTermPath is empty, and it then compares a40 against
                    ' the empty string.
                    Dim pathAttributeAvailability As Boolean = Not (String.IsNullOrEmpty(searchTermPath)) Or _
                        searchType = TaxonomyServiceSearchType.SearchByAbsoluteTermPath
                    Using reader As StringReader = New StringReader(resultXml)
                        Dim xPathDoc As New XPathDocument(reader)
                        Dim navigator As XPathNavigator = xPathDoc.CreateNavigator
                        ' The default filter uses only the term set. termSetID is placed inside a
                        ' double-quoted XPath literal.
                        Dim expressionText As String = _
                            String.Format("{0}[fennodex:string-equals-invariant-ignorecase(@a24,""{1}"")]", resultXmlNodeXPath, termSetID)
                        If (pathAttributeAvailability) Then
                            expressionText = _
                                String.Format("{0}[fennodex:string-equals-invariant-ignorecase(@a40,""{1}"") and fennodex:string-equals-invariant-ignorecase(@a24,""{2}"")]", resultXmlNodeXPath, searchTermPath, termSetID)
                        End If
                        ' The fennodex prefix must be mapped in this context before SetContext.
                        ' Otherwise the custom comparison functions cannot be resolved, evaluation
                        ' throws, and the catch returns Nothing.
                        Dim xPathContext As New XPathXsltContext
                        xPathContext.AddNamespace("fennodex", "urn:schemas-pelvera-com:xslt")

                        Dim xPathExpr As XPathExpression = navigator.Compile(expressionText)
                        xPathExpr.SetContext(xPathContext)

                        ' SelectSingleNode takes the first match in document order, and any later
                        ' matching TM nodes are ignored.
                        Dim termIdNav As XPathNavigator = navigator.SelectSingleNode(xPathExpr)
                        If (Not (termIdNav Is Nothing)) Then
                            ' a40 has to be read here, while the navigator is still on the TM
                            ' node. After the two MoveToParent calls, attributes are read from the
                            ' T element instead.
                            Dim termGuid As String = termIdNav.GetAttribute("a40", "")
                            ' The two steps go TM to TMS to T. If either fails, foundTerm stays
                            ' Nothing.
                            If (termIdNav IsNot Nothing AndAlso termIdNav.MoveToParent() AndAlso termIdNav.MoveToParent()) Then
                                Dim termLabel As String = termIdNav.GetAttribute("a9", "")
                                Dim completePath As String = String.Empty

                                ' Overwrites the ByVal termPath argument, so the caller's value is
                                ' unaffected. OuterXml makes T the document root, which is why
                                ' "/T/LS/TL" resolves.
                                termPath = GetTermLabel(termIdNav.OuterXml, _
                                                        "/T/LS/TL")

                                If (String.IsNullOrEmpty(termGuid)) Then
                                    completePath = termPath
                                Else
                                    ' For example, a40 "A;B" and label "C" give completePath
                                    ' "A|B|C". An empty a40 leaves just "C".
                                    completePath = String.Format("{0}|{1}", termGuid.Replace(";", "|"), termPath)
                                End If
                                ' The constructor takes (label, guid, path), so TermLabel receives
                                ' the a32 label and TermGuid receives the a9 value.
                                foundTerm = New TermDetails(termPath, termLabel, completePath)
                            End If

                        End If
                    End Using
                End If
            Catch ex As Exception
                ' Any parse or XPath failure is logged with all inputs under the name
                ' "GetTermDetails", and the method then returns Nothing.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPField.TaxonomyServiceConsumer", "GetTermDetails", _
                                                         resultXml, _
                                                         resultXmlNodeXPath, _
                                                         termPath, _
                                                         searchTermPath, _
                                                         termSetID, _
                                                         ex.Message)

            End Try
            Return foundTerm
        End Function

        ''' <summary>
        ''' Collects every term in the cached store whose TL a32 label starts with the trimmed
        ''' searchText and belongs to the field's term set. Returns True only when at least one
        ''' entry was added.
        ''' </summary>
        Friend Function SearchTerms(ByVal searchText As String) As Boolean
            Dim errorMessage As String = String.Empty
            SearchTerms = False
            Dim termPath As String = String.Empty
            Try
                ' The list is reset first, so results from an earlier search never survive a
                ' failed or empty one.
                ValueCollectionFieldTermDetails = New List(Of TermDetails)
                ' A Nothing searchText throws here and ends up in the catch, which returns False.
                ' errorMessage holds the search text, not an error.
                errorMessage = searchText.Trim
                termPath = errorMessage

                ' And evaluates both operands. The load is attempted only when the cache is empty
                ' and the retrieved flag is still False.
                If (String.IsNullOrEmpty(TaxonomySiteCollectionRootFullPath) And Not ValueCollectionFieldDetailsRetrieved) Then
                    GetTaxonomyStoresFromSiteCollection()
                End If

                ' The cache is tested again because the load attempt can leave it empty.
                If (Not (String.IsNullOrEmpty(TaxonomySiteCollectionRootFullPath))) Then
                    Using reader As StringReader = New StringReader(TaxonomySiteCollectionRootFullPath)
                        Dim xPathDoc As New XPathDocument(reader)
                        Dim navigator As XPathNavigator = xPathDoc.CreateNavigator
                        ' searchText is written as an XPath literal that can hold apostrophes
                        ' and double quotes.
                        Dim expressionText As String = String.Format("/Container/TermStore/T/LS/TL[fennodex:string-startswith-invariant-ignorecase(@a32,{0})]", ToXPathLiteral(termPath))
                        Dim xPathContext As New XPathXsltContext
                        xPathContext.AddNamespace("fennodex", "urn:schemas-pelvera-com:xslt")
                        Dim xPathExpr As XPathExpression = navigator.Compile(expressionText)
                        xPathExpr.SetContext(xPathContext)

                        Dim termIdNav As XPathNodeIterator = navigator.Select(xPathExpr)
                        ' With no prefix matches the list becomes Nothing, so the method returns
                        ' False.
                        If (termIdNav.Count = 0) Then
                            ValueCollectionFieldTermDetails = Nothing
                        Else
                            While (termIdNav.MoveNext)
                                Dim termIdNvg As XPathNavigator = termIdNav.Current
                                ' The navigator moves from TL to LS to T, and the T element's
                                ' OuterXml becomes the fragment searched below.
                                If (termIdNvg IsNot Nothing AndAlso termIdNvg.MoveToParent() AndAlso termIdNvg.MoveToParent()) Then
                                    Dim termItemXml As String = termIdNvg.OuterXml
                                    ' SearchByLabel with an empty searchTermPath means only the
                                    ' TermSetID filter applies to "//T/TMS/TM" in that fragment.
                                    Dim foundTerm As TermDetails = GetTermsByGuidSearch(termItemXml, _
                                                                                        "//T/TMS/TM", _
                                                                                        termPath, _
                                                                                        String.Empty, _
                                                                                        TaxonomyServiceSearchType.SearchByLabel, _
                                                                                        Me.SpecifiedField.TermSetID)
                                    ' The result is added even when it is Nothing. The list can
                                    ' therefore hold Nothing entries, and those still count toward
                                    ' the True result.
                                    ValueCollectionFieldTermDetails.Add(foundTerm)
                                End If

                            End While
                        End If
                    End Using
                Else
                    ValueCollectionFieldTermDetails = Nothing
                End If
            Catch ex As Exception
                ValueCollectionFieldTermDetails = Nothing
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPField.TaxonomyServiceConsumer", "SearchTerms", ex.Message)
            End Try
            ' For example, two prefix hits give Count 2 and return True. A Nothing list or an
            ' empty list returns False.
            Return (Not (ValueCollectionFieldTermDetails Is Nothing) AndAlso ValueCollectionFieldTermDetails.Count > 0)
        End Function

        Friend ReadOnly Property IsValidTaxonomyField() As Boolean
            Get
                Return _IsValidTaxonomyField
            End Get
        End Property

        Friend ReadOnly Property SingleValueFieldTerm() As TermDetails
            Get
                Return SingleValueFieldTermDetails
            End Get
        End Property

        Friend ReadOnly Property ValueCollectionFieldTerms() As List(Of TermDetails)
            Get
                Return ValueCollectionFieldTermDetails
            End Get
        End Property

        ''' <summary>
        ''' Sends labelPath as a nested chain of new terms under parentTermID through AddTerms, then
        ''' finds the deepest new term in the returned XML. Setup or service failures are rethrown
        ''' as RemotingException, while failures while reading the result return Nothing.
        ''' </summary>
        Friend Function AddTaxonomyTerm(ByVal parentTermID As String, _
                                        ByVal labelPath As String) As TermDetails
            Dim taxonomyServiceProxy As Taxonomywebservice = Nothing
            Dim addedTerm As TermDetails = Nothing

            Dim addTermsResultXml As String = String.Empty
            Dim termId As String = String.Empty

            Dim errorMessage As String = String.Empty
            Dim urlValue As String = String.Empty

            Try
                taxonomyServiceProxy = New Taxonomywebservice()
                ' With no related list, the field's own site hosts the taxonomy service. Otherwise
                ' the list's site does.
                Dim sourceSharePointSiteSelected As Boolean = (RelatedList Is Nothing)
                If (sourceSharePointSiteSelected) Then
                    urlValue = SpecifiedField.ParentWeb.Url
                    taxonomyServiceProxy.Url = _
                        HttpRequestManager.GetManagementUrl(SpecifiedField.ParentWeb.Url, _
                                                                   HttpRequestManager.SPWebServiceManagementName.TaxonomyService)
                Else
                    urlValue = RelatedList.ParentWeb.Url
                    taxonomyServiceProxy.Url = _
                        HttpRequestManager.GetManagementUrl(RelatedList.ParentWeb.Url, _
                                                                   HttpRequestManager.SPWebServiceManagementName.TaxonomyService)
                End If
                taxonomyServiceProxy.Credentials = RequestManager.Credentials
                ' urlValue must match the host chosen above so that the credential configuration
                ' applies to the same site.
                RequestManager.AssociateCredentialConfiguration(taxonomyServiceProxy, urlValue)

                ' Empty segments are dropped, so "A||B|" yields A and B. A path of only pipes
                ' yields nothing, and AddTerms is then not called.
                Dim splitText As String() = labelPath.Split(New String() {"|"}, StringSplitOptions.RemoveEmptyEntries)
                Dim splitTextLength As Long = splitText.Length
                If (splitTextLength > 0) Then
                    Dim termsDocument As New XmlDocument
                    Dim termCollectionElement As XmlElement = termsDocument.CreateElement("newTerms")
                    Dim termCollectionElementTemp As XmlElement = termCollectionElement
                    ' clientId counts from 1 in segment order. Every newTerm carries the same
                    ' parentTermId.
                    For index As Integer = 0 To splitTextLength - 1
                        Dim clientId As Integer = (index + 1)
                        Try
                            Dim termElement As XmlElement = termsDocument.CreateElement("newTerm")
                            Dim labelAttribute As XmlAttribute = termsDocument.CreateAttribute("label")
                            Dim clientIdAttribute As XmlAttribute = termsDocument.CreateAttribute("clientId")
                            Dim termParentIdAttribute As XmlAttribute = termsDocument.CreateAttribute("parentTermId")

                            labelAttribute.Value = splitText(index)
                            clientIdAttribute.Value = clientId
                            termParentIdAttribute.Value = parentTermID

                            termElement.Attributes.Append(labelAttribute)
                            termElement.Attributes.Append(clientIdAttribute)
                            termElement.Attributes.Append(termParentIdAttribute)

                            ' AppendChild returns the appended element, so each later term nests
                            ' inside the previous one. For example, "A|B|C" gives newTerms >
                            ' newTerm A > newTerm B > newTerm C.
                            termCollectionElementTemp = termCollectionElementTemp.AppendChild(termElement)
                            ' After the loop, termId holds the last segment's label, which the
                            ' parent lookup below uses as its search label. A failing iteration
                            ' therefore logs the previous segment.
                            termId = splitText(index)

                        Catch ex As Exception
                            ' A failure on one segment is logged and the loop continues. That
                            ' segment is left out of the request.
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("TaxonomyServiceConsumer", "AddTerm", ex.Message, termId, parentTermID)

                        End Try
                    Next
                    ' Only the root newTerms element's XML is sent. A malformed TermStoreGuid or
                    ' TermSetGuid makes New Guid throw, which ends up as a RemotingException.
                    addTermsResultXml = taxonomyServiceProxy.AddTerms(New Guid(SpecifiedField.TermStoreGuid), New Guid(SpecifiedField.TermSetGuid), 0, termCollectionElement.OuterXml)
                End If
            Catch ex As Exception
                ' Recording the message instead of throwing lets Finally dispose the proxy first.
                ' It also skips parsing the result and decides the rethrow below.
                errorMessage = ex.Message
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPField.TaxonomyServiceConsumer", "AddTerm", ex.Message, _
                                                         labelPath, _
                                                         parentTermID)
            Finally
                If (taxonomyServiceProxy IsNot Nothing) Then
                    taxonomyServiceProxy.Dispose()
                    taxonomyServiceProxy = Nothing
                End If
            End Try

            If (String.IsNullOrWhiteSpace(errorMessage)) Then
                Try
                    Dim parentTermLabel As String = String.Empty
                    Dim parentPath As String = String.Empty

                    Dim termGuid As Guid = Guid.Empty
                    ' The parent label lookup is skipped when parentTermID equals the empty Guid's
                    ' ToString text, compared ordinally and case-sensitively.
                    If (Not termGuid.ToString.Equals(parentTermID)) Then
                        ' Searches for the last segment's label with parentTermID as the term id.
                        ' The result is "a40 path|label" or empty.
                        parentTermLabel = GetTermByLabelSearch(parentTermID, termId)
                    End If
                    ' For "A|B|C" the split index gives completePath "A|B" and termLabel "C".
                    ' Without a pipe the index is -1, so completePath is empty and termLabel is
                    ' the whole string.
                    Dim pathSpliter As Integer = labelPath.LastIndexOf("|")
                    Dim completePath As String = String.Empty
                    If (pathSpliter >= 0) Then
                        completePath = labelPath.Substring(0, pathSpliter)
                    End If
                    Dim termLabel As String = labelPath.Substring(pathSpliter + 1)

                    ' For example, parent "P" with completePath "A|B" gives "P|A|B". Either part
                    ' alone is used when the other is empty.
                    If (String.IsNullOrWhiteSpace(parentTermLabel)) Then
                        parentPath = completePath
                    Else
                        If (String.IsNullOrWhiteSpace(completePath)) Then
                            parentPath = parentTermLabel
                        Else
                            parentPath = String.Format("{0}|{1}", parentTermLabel, completePath)
                        End If
                    End If
                    ' Matches the new TM whose a40 equals parentPath in semicolon form, for
                    ' example "P;A;B". termLabel is overwritten inside the search and only seeds
                    ' it.
                    addedTerm = GetTermsByGuidSearch(addTermsResultXml, _
                                                     "/TermStore/T/TMS/TM", _
                                                     termLabel, _
                                                     parentPath.Replace("|", ";"), _
                                                     TaxonomyServiceSearchType.SearchByAbsoluteTermPath, _
                                                     Me.SpecifiedField.TermSetID)
                Catch ex As Exception
                    ' Result-parsing failures are logged and yield Nothing rather than an
                    ' exception.
                    addedTerm = Nothing
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPField.TaxonomyServiceConsumer", "AddTerm", ex.Message)
                End Try

            End If
            If (Not (String.IsNullOrWhiteSpace(errorMessage))) Then
                ' Raised only after the Finally block has disposed the proxy.
                Throw New RemotingException(errorMessage)
            End If
            Return addedTerm
        End Function

        ''' <summary>
        ''' Clears the cached store XML and the single-value term, but not the search list. The next
        ''' SearchTerms reloads only if ValueCollectionFieldDetailsRetrieved is False.
        ''' </summary>
        Friend Sub ResetGetTaxonomySiteCollectionStore()
            TaxonomySiteCollectionRootFullPath = String.Empty
            SingleValueFieldTermDetails = Nothing
        End Sub

        ''' <summary>
        ''' Queries the service for an exact label match restricted to TermID. Returns "a40
        ''' path|label" for the single TM in the field's term set whose T element's a9 equals
        ''' TermID, and otherwise an empty string.
        ''' </summary>
        Friend Overloads Function GetTermByLabelSearch(ByVal TermID As String, ByVal TermLabel As String) As String
            Dim termPath As String = String.Empty

            Dim taxonomySetInformation As String = SpecifiedField.TermSetID

            Dim taxonomyServiceProxy As Taxonomywebservice = Nothing
            Dim termSearchResultXml As String = String.Empty

            Dim urlValue As String = String.Empty

            Try
                taxonomyServiceProxy = New Taxonomywebservice()
                ' Chooses the host the same way AddTaxonomyTerm does, so both calls reach the same
                ' service for a given consumer.
                Dim sourceSharePointSiteSelected As Boolean = (RelatedList Is Nothing)

                If (sourceSharePointSiteSelected) Then
                    urlValue = SpecifiedField.ParentWeb.Url
                    taxonomyServiceProxy.Url = _
                        HttpRequestManager.GetManagementUrl(SpecifiedField.ParentWeb.Url, _
                                                                   HttpRequestManager.SPWebServiceManagementName.TaxonomyService)
                Else
                    urlValue = RelatedList.ParentWeb.Url
                    taxonomyServiceProxy.Url = _
                        HttpRequestManager.GetManagementUrl(RelatedList.ParentWeb.Url, _
                                                                   HttpRequestManager.SPWebServiceManagementName.TaxonomyService)
                End If

                taxonomyServiceProxy.Credentials = RequestManager.Credentials
                RequestManager.AssociateCredentialConfiguration(taxonomyServiceProxy, urlValue)


                ' The trimmed TermID is sent as the only termId in the XML list argument.
                Dim termLcids As String = String.Format("<termIds><termId>{0}</termId></termIds>", TermID.Trim)

                ' Uses ExactMatch, and the result size limit comes from the related list.
                termSearchResultXml = taxonomyServiceProxy.GetTermsByLabel(TermLabel, _
                                                                           0, _
                                                                           StringMatchOption.ExactMatch, _
                                                                           RelatedList.MaxTaxonomyCollectionResultSize, _
                                                                           termLcids, _
                                                                           False)

                If (Not (String.IsNullOrEmpty(termSearchResultXml))) Then
                    Using reader As StringReader = New StringReader(termSearchResultXml)
                        Dim xPathDoc As New XPathDocument(reader)
                        Dim navigator As XPathNavigator = xPathDoc.CreateNavigator
                        Dim expressionText As String = String.Format("/TermStore/T/TMS/TM[fennodex:string-equals-invariant-ignorecase(@a24,""{0}"")]", taxonomySetInformation)
                        Dim xPathContext As New XPathXsltContext
                        xPathContext.AddNamespace("fennodex", "urn:schemas-pelvera-com:xslt")
                        Dim xPathExpressionValue As XPathExpression = navigator.Compile(expressionText)
                        xPathExpressionValue.SetContext(xPathContext)

                        Dim termIdNav As XPathNodeIterator = navigator.Select(xPathExpressionValue)
                        If (termIdNav IsNot Nothing) Then
                            ' Zero matches return empty right away. Two or more matches fall
                            ' through and also return empty, so only a unique match yields a path.
                            If (termIdNav.Count = 0) Then
                                ' Returning from inside Using and Try still runs Finally, so the
                                ' proxy is disposed.
                                Return String.Empty
                            ElseIf (termIdNav.Count = 1) Then
                                If (termIdNav.MoveNext) Then
                                    Dim termItemNav As XPathNavigator = termIdNav.Current
                                    Dim termGuid As String = termItemNav.GetAttribute("a40", "")
                                    If (termItemNav.MoveToParent() AndAlso termItemNav.MoveToParent()) Then
                                        Dim labelName As String = termItemNav.GetAttribute("a9", "")
                                        ' The path is built only when the T element's a9 equals
                                        ' TermID, ignoring case and surrounding spaces.
                                        If (String.Equals(TermID.Trim, labelName.Trim, StringComparison.InvariantCultureIgnoreCase)) Then
                                            Dim labelPath As String = GetTermLabel(termItemNav.OuterXml, _
                                                                     "/T/LS/TL")
                                            If (String.IsNullOrEmpty(termGuid.Trim)) Then
                                                termPath = labelPath
                                            Else
                                                ' For example, a40 "X;Y" and label "Z" return
                                                ' "X|Y|Z".
                                                termPath = String.Format("{0}|{1}", termGuid.Replace(";", "|"), labelPath)
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End Using

                End If
            Catch ex As Exception
                ' Failures are logged and return an empty string, which callers cannot tell apart
                ' from having no match.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPField.TaxonomyServiceConsumer", "GetTermByLabelSearch", ex.Message)
            Finally
                If (taxonomyServiceProxy IsNot Nothing) Then
                    taxonomyServiceProxy.Dispose()
                    taxonomyServiceProxy = Nothing
                End If
            End Try
            Return termPath
        End Function

        ''' <summary>
        ''' Runs the same exact-label query against the related list's site, then builds an "a12|a40
        ''' path|label" string from a unique TM match. Unlike the other overload, it does not check
        ''' a9.
        ''' </summary>
        Friend Overloads Function GetTermByLabelSearch(ByVal termId As String, _
                                                       ByVal termLabel As String, _
                                                       ByRef errorMessage As String) As String
            Dim termGUID, termBeforeLabelValue As String
            Dim termLabelPath As String = String.Empty
            Dim termSetId As String = Me.SpecifiedField.TermSetID

            Dim taxonomyServiceProxy As Taxonomywebservice = Nothing
            Dim termSearchResultXml As String = String.Empty
            Try
                taxonomyServiceProxy = New Taxonomywebservice()
                taxonomyServiceProxy.Url = _
                    HttpRequestManager.GetManagementUrl(RelatedList.ParentWeb.Url, _
                                                               HttpRequestManager.SPWebServiceManagementName.TaxonomyService)
                taxonomyServiceProxy.Credentials = RequestManager.Credentials
                RequestManager.AssociateCredentialConfiguration(taxonomyServiceProxy, RelatedList.ParentWeb.Url)

                Dim termLcids As String = String.Format("<termIds><termId>{0}</termId></termIds>", termId.Trim)

                termSearchResultXml = taxonomyServiceProxy.GetTermsByLabel(termLabel, _
                                                                           0, _
                                                                           StringMatchOption.ExactMatch, _
                                                                           RelatedList.MaxTaxonomyCollectionResultSize, _
                                                                           termLcids, _
                                                                           False)

                If (Not (String.IsNullOrEmpty(termSearchResultXml))) Then
                    Using reader As StringReader = New StringReader(termSearchResultXml)
                        Dim xPathDoc As New XPathDocument(reader)
                        Dim navigator As XPathNavigator = xPathDoc.CreateNavigator
                        Dim expressionText As String = String.Format("/TermStore/T/TMS/TM[fennodex:string-equals-invariant-ignorecase(@a24,""{0}"")]", termSetId)
                        Dim xPathContext As New XPathXsltContext
                        xPathContext.AddNamespace("fennodex", "urn:schemas-pelvera-com:xslt")
                        Dim xPathExpressionValue As XPathExpression = navigator.Compile(expressionText)
                        xPathExpressionValue.SetContext(xPathContext)

                        Dim termIdNav As XPathNodeIterator = navigator.Select(xPathExpressionValue)
                        If (termIdNav IsNot Nothing) Then
                            If (termIdNav.Count = 0) Then
                                Return String.Empty
                            ElseIf (termIdNav.Count = 1) Then
                                If (termIdNav.MoveNext) Then
                                    Dim termItemNav As XPathNavigator = termIdNav.Current

                                    ' A non-empty a12 becomes the leading segment with a trailing
                                    ' pipe.
                                    If (Not (String.IsNullOrEmpty(termItemNav.GetAttribute("a12", "")))) Then
                                        termBeforeLabelValue = termItemNav.GetAttribute("a12", "") & "|"
                                    End If

                                    If (Not (String.IsNullOrEmpty(termItemNav.GetAttribute("a40", "")))) Then
                                        ' The a40 path is skipped when termLabel already contains
                                        ' it. For example, a40 "A;B" with termLabel "A|B|C" adds
                                        ' nothing more.
                                        If (Not (termLabel.Contains(termItemNav.GetAttribute("a40", "").Replace(";", "|")))) Then
                                            termGUID = termItemNav.GetAttribute("a40", "").Replace(";", "|") & "|"
                                        End If
                                    End If

                                    termLabel &= "|"
                                    ' {3} is termLabelPath, which is still empty here. Variables
                                    ' left as Nothing format as empty, so for example a12 "X", a40
                                    ' "A;B" and label "C" produce "X|A|B|C|".
                                    termLabelPath = String.Format("{3}{0}{1}{2}", termBeforeLabelValue, _
                                                                                termGUID, _
                                                                                termLabel, _
                                                                                termLabelPath)
                                    ' The trailing pipe added above is removed, giving "X|A|B|C".
                                    Return termLabelPath.TrimEnd("|"c)
                                End If
                            End If
                        End If

                    End Using

                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPField.TaxonomyServiceConsumer", "GetTermByLabelSearch", ex.Message)
                ' errorMessage is written only on failure, so on success the caller's passed value
                ' is left unchanged.
                errorMessage = ex.Message
            Finally
                If (taxonomyServiceProxy IsNot Nothing) Then
                    taxonomyServiceProxy.Dispose()
                    taxonomyServiceProxy = Nothing
                End If
            End Try

            ' Reached when there is more than one match or after a failure. Both give an empty
            ' string.
            Return termLabelPath
        End Function

        ''' <summary>
        ''' Parses the XML fragment and returns the a32 attribute of the first node at
        ''' termLabelPath. Returns empty when no node matches or when parsing fails, and logs the
        ''' failure with its inputs.
        ''' </summary>
        Private Function GetTermLabel(ByVal termItemXml As String, _
                                      ByVal termLabelPath As String) As String
            Dim termLabel As String = String.Empty

            Try
                Using reader As New StringReader(termItemXml)
                    Dim xPathDocumentValue As XPathDocument = New XPathDocument(reader)
                    Dim xPathNavigatorValue As XPathNavigator = xPathDocumentValue.CreateNavigator()
                    Dim xPathExpressionValue As XPathNavigator = xPathNavigatorValue.SelectSingleNode(termLabelPath)

                    If (Not (xPathExpressionValue Is Nothing)) Then
                        ' XPathNavigator.GetAttribute returns an empty string when a32 is absent.
                        termLabel = xPathExpressionValue.GetAttribute("a32", "")
                    End If
                End Using
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPField.TaxonomyServiceConsumer", "GetTermLabel", ex.Message, _
                                                         termItemXml, _
                                                         termLabelPath)
            End Try
            Return termLabel
        End Function

    End Class

    ''' <summary>
    ''' Pairs a relative URL with its remote object type and an optional item number.
    ''' </summary>
    Friend Structure UrlInformation
        Public RelativeUrl As String
        Public UrlType As RemoteObjectType
        Public ItemID As Integer

        ''' <summary>
        ''' itemNumber defaults to 0 when it is omitted.
        ''' </summary>
        Friend Sub New(ByVal url As String, ByVal objectType As RemoteObjectType, Optional ByVal itemNumber As Integer = 0)
            RelativeUrl = url
            UrlType = objectType
            ItemID = itemNumber
        End Sub
    End Structure

End Class

''' <summary>
''' Holder for one field's name, internal name, value, extra value and validation messages.
''' </summary>
Public Class FieldDetails

    Public IsManadatoryField As Boolean
    Public Name As String
    Public InternalName As String
    Public ErrorMessage As String
    Public WarningMessage As String
    Public Value As Object
    Public AdditionalValue As Object

    ''' <summary>
    ''' Strings start empty rather than Nothing, and the flag starts False, so reading them never
    ''' yields Nothing before a caller assigns one.
    ''' </summary>
    Public Sub New()
        IsManadatoryField = False
        Name = String.Empty
        InternalName = String.Empty
        ErrorMessage = String.Empty
        WarningMessage = String.Empty
        Value = Nothing
        AdditionalValue = Nothing
    End Sub

End Class

End Namespace
