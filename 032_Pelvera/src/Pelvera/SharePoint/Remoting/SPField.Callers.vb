' SPField members under the names its own files call them by. The SPField files hold the same
' steps under other names; each member hands on to that step. The field node parser and the
' taxonomy result parser, which no file holds, read the field schema and term XML.
Imports System.Xml
Imports Pelvera.SharePoint.Remoting.RequestManagement

Namespace Pelvera.SharePoint.Remoting

    Partial Public Class SPField

        Friend Sub New(ByVal source As SPField)
            InitializeMembers()
            m_ParentWeb = source.m_ParentWeb
            m_ParentList = source.m_ParentList
            m_ContainingList = source.m_ContainingList
            m_FieldNode = source.m_FieldNode
            m_ListNode = source.m_ListNode
            LoadFieldNode(source.m_FieldNode)
        End Sub

        Private Sub InitializeMembers()
            ResetMembersOfSPField()
            m_Choices = New System.Collections.Specialized.StringCollection()
        End Sub

        ''' <summary>Reads the field's properties from its schema node (a Field element).</summary>
        Private Sub LoadFieldNode(ByVal fieldNode As XmlElement)
            If fieldNode Is Nothing Then Return
            m_FieldNode = fieldNode
            m_Title = fieldNode.GetAttribute("DisplayName")
            m_InternalName = fieldNode.GetAttribute("Name")
            If m_InternalName.Length = 0 Then m_InternalName = fieldNode.GetAttribute("StaticName")
            m_Type = fieldNode.GetAttribute("Type")
            m_AuthoringInfo = fieldNode.GetAttribute("AuthoringInfo")
            m_Description = fieldNode.GetAttribute("Description")
            m_Group = fieldNode.GetAttribute("Group")
            m_FieldRef = fieldNode.GetAttribute("FieldRef")
            m_ShowField = fieldNode.GetAttribute("ShowField")
            m_ResultType = fieldNode.GetAttribute("ResultType")
            Dim id As String = fieldNode.GetAttribute("ID")
            If id.Length > 0 Then
                Try
                    m_ID = New Guid(id)
                Catch ex As FormatException
                    m_ID = Guid.Empty
                End Try
            End If
            m_CanToggleHidden = FieldFlag(fieldNode, "CanToggleHidden")
            m_Hidden = FieldFlag(fieldNode, "Hidden")
            m_FromBaseType = FieldFlag(fieldNode, "FromBaseType")
            m_Filterable = FieldFlag(fieldNode, "Filterable")
            m_ReadOnlyField = FieldFlag(fieldNode, "ReadOnly")
            m_Reorderable = FieldFlag(fieldNode, "Reorderable")
            m_Required = FieldFlag(fieldNode, "Required")
            m_Sealed = FieldFlag(fieldNode, "Sealed")
            m_Sortable = FieldFlag(fieldNode, "Sortable")
            m_FillInChoice = FieldFlag(fieldNode, "FillInChoice")
            m_Indexed = FieldFlag(fieldNode, "Indexed")
            m_RichText = FieldFlag(fieldNode, "RichText")
            m_Percentage = FieldFlag(fieldNode, "Percentage")
            m_Min = fieldNode.GetAttribute("Min")
            m_Max = fieldNode.GetAttribute("Max")
            m_LookupListGuid = fieldNode.GetAttribute("List")
            m_LookupShowField = fieldNode.GetAttribute("ShowField")
            m_SourceID = fieldNode.GetAttribute("SourceID")
            m_LookupWebID = fieldNode.GetAttribute("WebId")
            m_RelatedField = fieldNode.GetAttribute("RelatedField")
            Dim defaultNode As XmlNode = fieldNode.SelectSingleNode("*[local-name()='Default']")
            m_DefaultValue = If(defaultNode Is Nothing, String.Empty, defaultNode.InnerText)
            m_Choices = New System.Collections.Specialized.StringCollection()
            For Each choice As XmlNode In fieldNode.SelectNodes("*[local-name()='CHOICES']/*[local-name()='CHOICE']")
                m_Choices.Add(choice.InnerText)
            Next
        End Sub

        Private Shared Function FieldFlag(ByVal fieldNode As XmlElement, ByVal name As String) As Boolean
            Return String.Equals(fieldNode.GetAttribute(name), "TRUE", StringComparison.OrdinalIgnoreCase)
        End Function

        Private Sub UpdateFieldInfoOnFieldNodeModification(ByVal fieldNode As XmlElement)
            LoadFieldNode(fieldNode)
        End Sub

        Private Function IsLookupCacheRequired() As Boolean
            Return DoesLookupCacheRequiredForCurrenContext()
        End Function

        Private Function IsReferenceCacheRequired() As Boolean
            Return DoesReferenceCacheRequiredForCurrenContext()
        End Function

        Private ReadOnly Property CanResolveColumnValue() As Boolean
            Get
                Return IsLookupListGuidValid
            End Get
        End Property

        Private ReadOnly Property FieldDisplayName() As String
            Get
                Return DisplayName
            End Get
        End Property

        Private ReadOnly Property IsPossibleValueEmpty() As Boolean
            Get
                Return Not Required
            End Get
        End Property

        Private ReadOnly Property AllowMultiChoiceValuesInSingleChoice() As Boolean
            Get
                Return DoesAllowChoiceValueAdditionForcibily
            End Get
        End Property

        Private ReadOnly Property ParentField() As SPField
            Get
                Return Me
            End Get
        End Property

        Private Shared Function GetApplicationUrl(ByVal web As SPWeb) As String
            Return web.TopSiteUrl
        End Function

        ''' <summary>Resolves a user value to its site user ID and name; returns an error text or empty.</summary>
        Friend Function GetUserMetadata(ByVal value As String, ByRef userId As String, ByRef userName As String) As String
            Dim loginName As String = String.Empty
            userId = ParentWeb.QueryUserID(value, UserIDQueryType.LoginName, loginName)
            If userId = "-1" Then
                userId = ParentWeb.QueryUserID(value, UserIDQueryType.UserName, loginName)
            End If
            If userId = "-1" Then Return "The user '" & value & "' could not be found in the site [" & DisplayName & "]."
            userName = If(String.IsNullOrEmpty(loginName), value, loginName)
            Return String.Empty
        End Function

        Friend Function ResolveUserMetadata(ByVal value As String, ByRef userId As String, ByRef userName As String) As String
            Return GetUserMetadata(value, userId, userName)
        End Function

        Friend ReadOnly Property TermStoreGuid() As String
            Get
                Return TermStoreID
            End Get
        End Property

        Friend ReadOnly Property TermSetGuid() As String
            Get
                Return TermSetID
            End Get
        End Property

        ''' <summary>Looks the term of a taxonomy hidden list item up by its label; returns an error text or empty.</summary>
        Friend Function GetTermGuidByLookupId(ByVal termId As String, ByRef termGuid As String) As String
            Dim details As TaxonomyServiceConsumer.TermDetails = GetTermDetails(termId)
            If details Is Nothing Then Return "The term '" & termId & "' could not be found in the term set of [" & DisplayName & "]."
            termGuid = details.TermGuid
            Return String.Empty
        End Function

        Partial Public Class LocalCacheProvider

            Friend ReadOnly Property CollectorID() As Guid
                Get
                    Return idOfSuspendedRequest
                End Get
            End Property

            Friend Sub Unmount()
                CloseCacheFile()
            End Sub

            Friend ReadOnly Property IsAsyncCollectionCompleted() As Boolean
                Get
                    Return Not isCollectionSuspended
                End Get
            End Property

            Friend Function ProbeCachedIDForAnItem(ByVal columnValue As String) As String
                Return GetIDForColumnValue(columnValue)
            End Function

            Friend Sub FetchLookupValues(ByVal columnValue As String)
                StartCachingFrom(columnValue)
            End Sub

            Friend ReadOnly Property IsUniqueIDAvailable() As Boolean
                Get
                    Return Not String.IsNullOrEmpty(idOfItemToCollect) AndAlso idOfItemToCollect <> "-1"
                End Get
            End Property

            Friend ReadOnly Property UniqueID() As String
                Get
                    Return idOfItemToCollect
                End Get
            End Property

            Friend ReadOnly Property FieldPoolCreated() As Boolean
                Get
                    Return FileExist
                End Get
            End Property

            Friend Function GetRelativeUrlColumnValue(ByVal columnValue As String) As RelativeUrlDetails
                Return GetRelativeUrlForColumnValue(columnValue)
            End Function

            Friend Sub AddValueToCache(ByVal columnValue As String)
                StartCachingFrom(columnValue)
            End Sub

            Private Sub CreateNextEntityFile()
                CreateNewEntityFile()
            End Sub

            Private Shared Function CleanLastTrail(ByVal dtd As System.Text.StringBuilder, ByVal definition As List(Of String)) As String
                Return dtd.ToString() & String.Join(", ", definition) & ")>"
            End Function

            Private Sub WriteElementDeclaration(ByVal elementName As String)
                Me._dtdWriter.WriteLine("<!ELEMENT " & elementName & " " & vbTab & "(#PCDATA)>")
            End Sub

            Friend ReadOnly Property m_field() As SPField
                Get
                    Return _spfield
                End Get
            End Property

            Friend ReadOnly Property m_query() As SPQuery
                Get
                    Return _query
                End Get
            End Property

            Friend Property m_cacheFilePath() As String
                Get
                    Return m_filePath
                End Get
                Set(ByVal value As String)
                    m_filePath = value
                End Set
            End Property

            Friend Sub WriteTheXMLHeadersDTD()
                WriteInitialDTDHeadersForCacheFiles(IO.Path.GetFileNameWithoutExtension(m_filePath))
            End Sub

            Friend Sub AppendCacheFileToIndex()
                AppendEntityRefToXML()
            End Sub

        End Class

        Partial Public Class TaxonomyServiceConsumer

            Friend m_cmpCalledFirstTime As Boolean = True

            Friend Function GetTermSetLabelPathTraversalDirectory(ByVal value As String, ByVal searchType As TaxonomyServiceSearchType) As Boolean
                Return TryResolvingTerm(value, searchType)
            End Function

            Friend ReadOnly Property TermSetDirectory() As TermDetails
                Get
                    Return resultingTerm
                End Get
            End Property

            Friend Sub FillGuidLabelPathTraversalDirectory()
                m_cmpCalledFirstTime = False
                GetTermSetSummary()
            End Sub

            Friend Function CollectTerms(ByVal termLabel As String) As Boolean
                Return SearchTerms(termLabel)
            End Function

            Friend ReadOnly Property TermSetCollection() As List(Of TermDetails)
                Get
                    Return ValueCollectionFieldTermDetails
                End Get
            End Property

            Friend Function GetTermLabelPathTraversalDirectory(ByVal termId As String, ByVal termValue As String) As String
                Return GetTermByLabelSearch(termId, termValue)
            End Function

            Friend Function GetTermSetSequenceTraversalDirectory(ByVal termId As String, ByVal termValue As String, ByRef errorMessage As String) As String
                Return GetTermByLabelSearch(termId, termValue, errorMessage)
            End Function

            Friend Function AddTerm(ByVal parentTermGuid As String, ByVal termHierarchy As String) As TermDetails
                Return AddTaxonomyTerm(parentTermGuid, termHierarchy)
            End Function

            ''' <summary>
            ''' Builds the term found at a T element of the taxonomy service's term XML: its ID (a9),
            ''' its first label (TL/a32) and its path in the term set (TMS/TM/a40).
            ''' </summary>
            Private Function ParseTermSetResult(ByVal itemXml As String, ByVal termMatchPath As String, ByVal termPathName As String, ByVal parentPathNames As String, ByVal searchType As TaxonomyServiceSearchType, ByVal termSetId As String) As TermDetails
                Dim document As New XmlDocument()
                document.LoadXml(itemXml)
                Dim term As XmlElement = document.DocumentElement
                Dim label As XmlElement = CType(term.SelectSingleNode("LS/TL"), XmlElement)
                Dim guid As String = term.GetAttribute("a9")
                Dim path As String = String.Empty
                For Each membership As XmlElement In term.SelectNodes("TMS/TM")
                    If String.IsNullOrEmpty(termSetId) OrElse String.Equals(membership.GetAttribute("a24"), termSetId, StringComparison.OrdinalIgnoreCase) Then
                        path = membership.GetAttribute("a40")
                        Exit For
                    End If
                Next
                If searchType = TaxonomyServiceSearchType.SearchByAbsoluteTermPath AndAlso Not String.Equals(path, parentPathNames, StringComparison.OrdinalIgnoreCase) Then
                    Return Nothing
                End If
                Dim labelText As String = If(label Is Nothing, termPathName, label.GetAttribute("a32"))
                Return New TermDetails(labelText, guid, If(path.Length = 0, labelText, path & ";" & labelText))
            End Function

            ''' <summary>Reads the term set of the field from the taxonomy web service of its site collection.</summary>
            Private Sub GetTaxonomyStoresFromSiteCollection()
                ValueCollectionFieldDetailsRetrieved = True
                Using service As New TaxonomyManagement.Taxonomywebservice()
                    Dim web As SPWeb = SpecifiedField.ParentWeb
                    service.Url = HttpRequestManager.GetManagementUrl(web.Url, HttpRequestManager.SPWebServiceManagementName.TaxonomyService)
                    web.RequestManager.AssociateCredentialConfiguration(service, web.Url)
                    Dim serverTimeStamps As String = String.Empty
                    TaxonomySiteCollectionRootFullPath = service.GetTermSets("<sspIds><sspId>" & SpecifiedField.TermStoreID & "</sspId></sspIds>", "<termSetIds><termSetId>" & SpecifiedField.TermSetID & "</termSetId></termSetIds>", web.LCID, "<timeStamps><timeStamp>" & Date.MinValue.Ticks & "</timeStamp></timeStamps>", "<versions><version>1</version></versions>", serverTimeStamps)
                End Using
            End Sub

        End Class

    End Class

End Namespace
