' Reads data from remote lists through the Lists web service's GetListItems call for this part of
' FieldDefinition. The two FetchListItems overloads read the first row returned from the list in
' ListContext and fill a ListItemInfo from it. QueryListItemValue reads one field of a row in the
' lookup list named by FieldGuidText. CheckListAccess sends a probe query to that same list, and
' LookupUserGroup passes an account name to the site's ResolvePrincipal. Each SOAP request follows
' the same path: it builds Query, ViewFields and QueryOptions elements in a new XmlDocument,
' points a new Lists proxy at ListContext.Site.WebUrl with the binding's credentials and proxy
' settings, reloads the reply into a second document and reads only the first child of its data
' element. Exceptions raised inside the Try blocks become a returned or ByRef message and an error
' log entry, and each Finally disposes any proxy that was created.
#Region "Namespace Imports"

Imports System.Text
Imports System.Web
Imports System.Web.Services.Protocols
Imports System.Xml
Imports SharePointDefinition
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.ListManagement
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.SharePoint.Remoting.UserGroupManagement
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.Text

#End Region

Namespace SiteManagement

    Partial Public Class FieldDefinition

#Region "Methods"

#Region "Friend Methods"

        ''' <summary>
        ''' Gets the first list item that matches the query of the given connection settings.
        ''' </summary>
        Friend Function FetchListItems(ByVal connectionSettings As ConnectionSettings,
                                       ByVal folderUrl As String,
                                       ByVal scope As SPViewScope,
                                       ByRef errorMessage As String) As ListItemInfo

            ' Local Declarations
            Dim itemInfo As ListItemInfo
            Dim objectType As String
            Dim listsService As Lists = Nothing
            ' itemInfo starts as Nothing, the type's default. It is returned in that state when
            ' ListContext is missing, when the request fails before a row is read, or when the
            ' reply has no rows.
            itemInfo = Nothing
            Dim queryNode As XmlNode
            Dim queryOptionsNode As XmlNode
            Dim itemName As String
            Dim requestDocument As XmlDocument
            Dim responseDocument As XmlDocument
            Dim resultNode As XmlNode
            Dim viewFieldsNode As XmlNode

            Try

                ' errorMessage is cleared first, so an empty string on return means no failure was
                ' recorded on any path below.
                errorMessage = String.Empty
                itemName = String.Empty
                objectType = String.Empty

                ' Without a list context nothing is queried. Only the not-found message is set,
                ' and itemInfo is returned in its initial state.
                If ListContext IsNot Nothing Then

                    ' This version family is refused by throwing here. The general Catch below
                    ' turns that into errorMessage and a log entry, so the exception does not
                    ' reach the caller.
                    If Site.Server.VersionFamily = SPVersionFamily.SharePoint2003 Then

                        Throw New SharePointException(ResourceStrings.UnsupportedVersionMessage())

                    End If

                    ' requestDocument only owns the three parameter elements created below;
                    ' responseDocument receives the parsed reply.
                    requestDocument = New XmlDocument()
                    responseDocument = New XmlDocument()

                    ' Assigning InnerXml parses the text as markup. Text that is not a well-formed
                    ' fragment raises an XmlException, which ends up in the general Catch.
                    queryNode = requestDocument.CreateElement(ResourceStrings.QueryElement())
                    queryNode.InnerXml = connectionSettings.SiteUrl

                    viewFieldsNode = requestDocument.CreateElement(ResourceStrings.ViewFieldsElement())
                    viewFieldsNode.InnerXml = ResourceStrings.ItemViewFieldsXml()

                    queryOptionsNode = requestDocument.CreateElement(ResourceStrings.QueryOptionsElement())

                    Dim optionsBuilder As New StringBuilder()

                    ' A null or empty folderUrl targets the list root. Any other value is encoded
                    ' and placed between the option fragments.
                    If String.IsNullOrEmpty(folderUrl) Then

                        optionsBuilder.Append(ResourceStrings.RootFolderOptionXml())

                    Else

                        ' HtmlEncode escapes markup characters, so a folder value such as a&b is
                        ' inserted as a&amp;b and the assembled options still parse when assigned
                        ' through InnerXml.
                        optionsBuilder.Append(ResourceStrings.FolderOptionStart() & HttpUtility.HtmlEncode(folderUrl) & ResourceStrings.FolderOptionEnd())

                    End If

                    ' A scope other than these three appends no scope fragment, so the options
                    ' hold only the folder part.
                    If scope = SPViewScope.RecursiveAll Then

                        optionsBuilder.Append(ResourceStrings.RecursiveAllScopeXml())

                    ElseIf scope = SPViewScope.Recursive Then

                        optionsBuilder.Append(ResourceStrings.RecursiveScopeXml())

                    ElseIf scope = SPViewScope.FilesOnly Then

                        optionsBuilder.Append(ResourceStrings.FilesOnlyScopeXml())

                    End If

                    queryOptionsNode.InnerXml = optionsBuilder.ToString()

                    ' A new proxy is created per call and disposed in Finally. ConfigureProxy has
                    ' to run before GetListItems for the request to use the binding's proxy
                    ' settings.
                    listsService = New Lists()
                    listsService.Url = ListContext.Site.WebUrl & ResourceStrings.ListsServicePath()
                    listsService.Credentials = ListContext.Site.Binding.Credentials
                    ListContext.Site.Binding.ConfigureProxy(listsService, ListContext.Site.WebUrl)

                    ' Excecute request to get the list items
                    resultNode = listsService.GetListItems(ListContext.ListId.ToString(), Nothing, queryNode, viewFieldsNode, ResourceStrings.DefaultRowLimit(), queryOptionsNode, Nothing)
                    ' Reloading OuterXml with the declaration prepended gives a standalone
                    ' document whose DocumentElement is the reply root, so the data element can be
                    ' looked up by name.
                    responseDocument.LoadXml(ResourceStrings.XmlDeclaration() & resultNode.OuterXml)

                    ' Item(name) returns the first child element with that name, or Nothing. When
                    ' it is Nothing, reading ChildNodes below throws and the outer general Catch
                    ' reports it.
                    Dim dataElement As XmlElement = responseDocument.DocumentElement.Item(ResourceStrings.DataElement())

                    ' Only the first row is used: the Exit For after the inner Try ends the loop
                    ' whether or not that row was processed. With no rows the body never runs and
                    ' itemInfo keeps its initial value.
                    For Each itemElement As XmlElement In dataElement.ChildNodes

                        Try

                            If itemElement.HasAttribute(ResourceStrings.FileRefAttribute()) Then

                                itemName = itemElement.Attributes(ResourceStrings.FileRefAttribute()).Value
                                ' The name is the prefix plus everything after the first
                                ' separator. For a FileRef of 12, then the separator, then
                                ' Docs/a.txt, the result is the prefix followed by Docs/a.txt. If
                                ' the separator is absent, IndexOf gives -1 and Substring(0) keeps
                                ' the whole value.
                                itemName = ResourceStrings.NamePrefix() & itemName.Substring(itemName.IndexOf(ResourceStrings.IdSeparator()) + 1)

                            End If

                            ' Type precedence: an explicit type attribute wins, then the mere
                            ' presence of the alternate attribute maps to a fixed value, and
                            ' otherwise the default type value is used.
                            If itemElement.HasAttribute(ResourceStrings.ObjectTypeAttribute()) Then

                                objectType = itemElement.Attributes(ResourceStrings.ObjectTypeAttribute()).Value

                            ElseIf itemElement.HasAttribute(ResourceStrings.AlternateTypeAttribute()) Then

                                objectType = ResourceStrings.AlternateTypeValue()

                            Else

                                objectType = ResourceStrings.DefaultTypeValue()

                            End If

                            If itemElement.HasAttribute(ResourceStrings.IdAttribute()) Then

                                ' CInt on a non-numeric ID throws InvalidCastException. The inner
                                ' Catch records it, and any fields already set on itemInfo stay as
                                ' they are.
                                itemInfo.Id = CInt(itemElement.Attributes(ResourceStrings.IdAttribute()).Value)

                            End If

                            itemInfo.ObjectName = itemName

                            ' The folder test runs on the type string chosen above. Otherwise the
                            ' list's BaseType decides: a value of 1 gives File and anything else
                            ' gives ListItem.
                            If objectType.EndsWith(ResourceStrings.FolderTypeSuffix()) Then

                                itemInfo.ObjectType = RemoteObjectType.Folder

                            ElseIf ListContext.BaseType = 1 Then

                                itemInfo.ObjectType = RemoteObjectType.File

                            Else

                                itemInfo.ObjectType = RemoteObjectType.ListItem

                            End If

                        Catch ex As Exception

                            ' Failures while reading the row only set errorMessage. Unlike the
                            ' outer handlers, they write no log entry.
                            errorMessage = ex.Message

                        End Try

                        Exit For

                    Next

                Else

                    ' The missing-list message embeds connectionSettings.SiteUrl between the
                    ' resource fragments.
                    errorMessage = ResourceStrings.ListNotFoundMessage() & connectionSettings.SiteUrl & ResourceStrings.MessageEnd()

                End If

            Catch ex As SoapException

                ' A SOAP fault carries the server's text in Detail. That text is combined with the
                ' site URL and then logged.
                errorMessage = ex.Detail.InnerText & ResourceStrings.ErrorSeparator() & connectionSettings.SiteUrl & ResourceStrings.MessageEnd()
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.FetchListItemsLogMethod(), errorMessage)

            Catch ex As Exception

                errorMessage = ex.Message & ResourceStrings.ErrorSeparator() & connectionSettings.SiteUrl & ResourceStrings.MessageEnd()
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.FetchListItemsLogMethod(), errorMessage)

            Finally

                ' Finally runs on every path. The IsNot Nothing guard covers failures that happen
                ' before the proxy was created.
                If listsService IsNot Nothing Then

                    listsService.Dispose()
                    listsService = Nothing

                End If

                ' Clearing these locals does not affect the result, because only itemInfo is
                ' returned.
                requestDocument = Nothing
                responseDocument = Nothing
                viewFieldsNode = Nothing
                queryOptionsNode = Nothing
                queryNode = Nothing
                resultNode = Nothing

            End Try

            Return itemInfo

        End Function

        ''' <summary>
        ''' Gets the first list item that matches the given query.
        ''' </summary>
        Friend Function FetchListItems(ByVal query As String,
                                       ByVal folderUrl As String,
                                       ByVal scope As SPViewScope,
                                       ByRef errorMessage As String) As ListItemInfo

            ' Local Declarations
            Dim itemInfo As ListItemInfo
            Dim objectType As String
            Dim listsService As Lists = Nothing
            ' Same flow as the overload above. The only differences are where the Query content
            ' comes from and what text the error messages echo.
            itemInfo = Nothing
            Dim queryNode As XmlNode
            Dim queryOptionsNode As XmlNode
            Dim itemName As String
            Dim requestDocument As XmlDocument
            Dim responseDocument As XmlDocument
            Dim resultNode As XmlNode
            Dim viewFieldsNode As XmlNode

            Try

                ' An empty errorMessage on return means nothing failed, matching the other
                ' overload.
                errorMessage = String.Empty
                itemName = String.Empty
                objectType = String.Empty

                If ListContext IsNot Nothing Then

                    If Site.Server.VersionFamily = SPVersionFamily.SharePoint2003 Then

                        Throw New SharePointException(ResourceStrings.UnsupportedVersionMessage())

                    End If

                    requestDocument = New XmlDocument()
                    responseDocument = New XmlDocument()

                    queryNode = requestDocument.CreateElement(ResourceStrings.QueryElement())
                    ' The caller's query text becomes the Query element's inner markup. It is
                    ' parsed by InnerXml, so it must be a well-formed fragment, and the same text
                    ' is echoed in every error message below.
                    queryNode.InnerXml = query

                    viewFieldsNode = requestDocument.CreateElement(ResourceStrings.ViewFieldsElement())
                    viewFieldsNode.InnerXml = ResourceStrings.ItemViewFieldsXml()

                    queryOptionsNode = requestDocument.CreateElement(ResourceStrings.QueryOptionsElement())

                    Dim optionsBuilder As New StringBuilder()

                    If String.IsNullOrEmpty(folderUrl) Then

                        optionsBuilder.Append(ResourceStrings.RootFolderOptionXml())

                    Else

                        ' The folder value is encoded the same way as in the other overload, so
                        ' both overloads accept identical folder input.
                        optionsBuilder.Append(ResourceStrings.FolderOptionStart() & HttpUtility.HtmlEncode(folderUrl) & ResourceStrings.FolderOptionEnd())

                    End If

                    If scope = SPViewScope.RecursiveAll Then

                        optionsBuilder.Append(ResourceStrings.RecursiveAllScopeXml())

                    ElseIf scope = SPViewScope.Recursive Then

                        optionsBuilder.Append(ResourceStrings.RecursiveScopeXml())

                    ElseIf scope = SPViewScope.FilesOnly Then

                        optionsBuilder.Append(ResourceStrings.FilesOnlyScopeXml())

                    End If

                    queryOptionsNode.InnerXml = optionsBuilder.ToString()

                    listsService = New Lists()
                    listsService.Url = ListContext.Site.WebUrl & ResourceStrings.ListsServicePath()
                    listsService.Credentials = ListContext.Site.Binding.Credentials
                    ListContext.Site.Binding.ConfigureProxy(listsService, ListContext.Site.WebUrl)

                    ' Excecute request to get the list items
                    resultNode = listsService.GetListItems(ListContext.ListId.ToString(), Nothing, queryNode, viewFieldsNode, ResourceStrings.DefaultRowLimit(), queryOptionsNode, Nothing)
                    ' The reply is reloaded as a standalone document before the data element is
                    ' looked up by name.
                    responseDocument.LoadXml(ResourceStrings.XmlDeclaration() & resultNode.OuterXml)

                    Dim dataElement As XmlElement = responseDocument.DocumentElement.Item(ResourceStrings.DataElement())

                    ' Only the first row is read, because of the Exit For after the inner Try. An
                    ' empty reply leaves itemInfo in its initial state.
                    For Each itemElement As XmlElement In dataElement.ChildNodes

                        Try

                            If itemElement.HasAttribute(ResourceStrings.FileRefAttribute()) Then

                                itemName = itemElement.Attributes(ResourceStrings.FileRefAttribute()).Value
                                ' The FileRef value is trimmed after its first separator, exactly
                                ' as in the other overload.
                                itemName = ResourceStrings.NamePrefix() & itemName.Substring(itemName.IndexOf(ResourceStrings.IdSeparator()) + 1)

                            End If

                            If itemElement.HasAttribute(ResourceStrings.ObjectTypeAttribute()) Then

                                objectType = itemElement.Attributes(ResourceStrings.ObjectTypeAttribute()).Value

                            ElseIf itemElement.HasAttribute(ResourceStrings.AlternateTypeAttribute()) Then

                                objectType = ResourceStrings.AlternateTypeValue()

                            Else

                                objectType = ResourceStrings.DefaultTypeValue()

                            End If

                            If itemElement.HasAttribute(ResourceStrings.IdAttribute()) Then

                                itemInfo.Id = CInt(itemElement.Attributes(ResourceStrings.IdAttribute()).Value)

                            End If

                            itemInfo.ObjectName = itemName

                            ' Classification rules are identical to the other overload, so the two
                            ' overloads stay consistent for the same row.
                            If objectType.EndsWith(ResourceStrings.FolderTypeSuffix()) Then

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

                    ' Here the not-found message quotes the query text instead of a site URL.
                    errorMessage = ResourceStrings.ListNotFoundMessage() & query & ResourceStrings.MessageEnd()

                End If

            Catch ex As SoapException

                errorMessage = ex.Detail.InnerText & ResourceStrings.ErrorSeparator() & query & ResourceStrings.MessageEnd()
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.FetchListItemsLogMethod(), errorMessage)

            Catch ex As Exception

                errorMessage = ex.Message & ResourceStrings.ErrorSeparator() & query & ResourceStrings.MessageEnd()
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.FetchListItemsLogMethod(), errorMessage)

            Finally

                If listsService IsNot Nothing Then

                    listsService.Dispose()
                    listsService = Nothing

                End If

                requestDocument = Nothing
                responseDocument = Nothing
                viewFieldsNode = Nothing
                queryOptionsNode = Nothing
                queryNode = Nothing
                resultNode = Nothing

            End Try

            Return itemInfo

        End Function

        ''' <summary>
        ''' Resolves the given user or group account and returns an error message when it can not be resolved.
        ''' </summary>
        Friend Function LookupUserGroup(ByVal accountName As String,
                                        ByRef principalId As String,
                                        ByRef principalName As String) As String

            ' Local Declarations
            Dim errorMessage As String
            Dim userGroupService As UserGroup = Nothing

            errorMessage = String.Empty
            ' principalId is preset to the not-found marker. If ResolvePrincipal throws, the
            ' caller sees that marker rather than the value it passed in.
            principalId = ResourceStrings.NotFoundValue()

            Try

                ' Logs the state before resolution: the marker, the account name and the incoming
                ' principalName.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.LookupUserGroupStartLog(), principalId, accountName, principalName)

                ' ResolvePrincipal receives ListContext.PrincipalScope, and its result is checked
                ' against two sentinel values below.
                principalId = ListContext.Site.ResolvePrincipal(accountName, ListContext.PrincipalScope, principalName)

                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.LookupUserGroupEndLog(), principalId, accountName, principalName)

                ' Both sentinels produce a message naming the field and the quoted account. The
                ' unresolved sentinel is first replaced by the not-found marker, so callers only
                ' have to test one marker value.
                If principalId = ResourceStrings.NotFoundValue() Then

                    errorMessage = ResourceStrings.MessagePrefix() & DisplayName2 & ResourceStrings.UserGroupNotFoundMessage() & StringFormat.Quotes(accountName)

                ElseIf principalId = ResourceStrings.UnresolvedValue() Then

                    principalId = ResourceStrings.NotFoundValue()
                    errorMessage = ResourceStrings.MessagePrefix() & DisplayName2 & ResourceStrings.UserGroupUnresolvedMessage() & StringFormat.Quotes(accountName)

                End If

            Catch ex As SoapException

                ' For SOAP faults the message includes the server's detail text ahead of the
                ' quoted account name.
                errorMessage = ResourceStrings.MessagePrefix() & DisplayName2 & ResourceStrings.UserGroupErrorMessage() & ex.Detail.InnerText & ResourceStrings.QuoteSeparator() & StringFormat.Quotes(accountName)
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.LookupUserGroupLogMethod(), errorMessage)

            Catch ex As Exception

                ' Any other exception is reported to the caller as the ordinary not-found message.
                ' The original exception text appears only in the log entry.
                errorMessage = ResourceStrings.MessagePrefix() & DisplayName2 & ResourceStrings.UserGroupNotFoundMessage() & StringFormat.Quotes(accountName)
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.LookupUserGroupLogMethod(), ResourceStrings.LookupUserGroupErrorLog(), errorMessage, ex.Message)

            Finally

                If userGroupService IsNot Nothing Then

                    userGroupService.Dispose()
                    userGroupService = Nothing

                End If

            End Try

            ' This runs after success and failure alike. It keeps only the text after the last
            ' separator, so a name of the form A, separator, B, separator, C becomes C.
            If principalName IsNot Nothing AndAlso principalName.Contains(ResourceStrings.AccountSeparator()) Then

                principalName = principalName.Substring(principalName.LastIndexOf(ResourceStrings.AccountSeparator()) + 1)

            End If

            Return errorMessage

        End Function

        ''' <summary>
        ''' Gets the value of the lookup field for the given item and returns an error message on failure.
        ''' </summary>
        Friend Function QueryListItemValue(ByVal itemValue As String,
                                           ByRef lookupValue As String) As String

            ' Local Declarations
            Dim fieldName As String
            Dim errorMessage As String
            Dim encodedValue As String
            Dim listsService As Lists = Nothing

            ' All outputs are cleared here. When IsValidGuid is False nothing else runs, and an
            ' empty message with an empty lookupValue is returned.
            errorMessage = String.Empty
            encodedValue = String.Empty
            fieldName = String.Empty
            lookupValue = String.Empty

            If IsValidGuid Then

                Dim queryNode As XmlNode
                Dim queryOptionsNode As XmlNode
                Dim requestDocument As XmlDocument
                Dim responseDocument As XmlDocument
                Dim resultNode As XmlNode
                Dim viewFieldsNode As XmlNode
                ' TryParse here only decides whether itemValue is numeric. For example, "42" takes
                ' the item-ID query path and "Blue" takes the LookupItemId path.
                Dim itemId As Integer = -1

                ' A non-negative AuthenticationMode builds and sends the SOAP request directly.
                ' Any other mode hands the same inputs to the binding's ClientService in the Else
                ' branch.
                If Site.Binding.AuthenticationMode >= 0 Then

                    Try

                        If Integer.TryParse(itemValue, itemId) Then

                            ' Without the lookup list's GUID text or the internal field name no
                            ' request can be built. A message is returned and lookupValue stays
                            ' empty.
                            If String.IsNullOrEmpty(FieldGuidText) OrElse String.IsNullOrEmpty(InternalFieldName) Then

                                errorMessage = ResourceStrings.MissingLookupListMessage() & DisplayName2 & ResourceStrings.ItemValueMessage() & itemValue & ResourceStrings.MissingLookupFieldMessage()

                            Else

                                requestDocument = New XmlDocument()
                                responseDocument = New XmlDocument()

                                encodedValue = HttpUtility.HtmlEncode(itemValue)
                                fieldName = InternalFieldName

                                queryNode = requestDocument.CreateElement(ResourceStrings.QueryElement())
                                ' The encoded item value is placed between the ID query fragments,
                                ' so the request asks for the row with that ID in the lookup list.
                                queryNode.InnerXml = ResourceStrings.IdQueryStart() & encodedValue & ResourceStrings.QueryEnd()

                                viewFieldsNode = requestDocument.CreateElement(ResourceStrings.ViewFieldsElement())
                                ' The view fields ask only for the field's internal name, which
                                ' limits the reply's row attributes to that column plus whatever
                                ' the service adds itself.
                                viewFieldsNode.InnerXml = ResourceStrings.FieldRefStart() & fieldName & ResourceStrings.FieldRefEnd()

                                queryOptionsNode = requestDocument.CreateElement(ResourceStrings.QueryOptionsElement())
                                queryOptionsNode.InnerXml = ResourceStrings.LookupQueryOptionsXml()

                                listsService = New Lists()
                                listsService.Url = ListContext.Site.WebUrl & ResourceStrings.ListsServicePath()
                                listsService.Credentials = ListContext.Site.Binding.Credentials
                                ListContext.Site.Binding.ConfigureProxy(listsService, ListContext.Site.WebUrl)

                                ' Excecute request to get the lookup item
                                resultNode = listsService.GetListItems(FieldGuidText, Nothing, queryNode, viewFieldsNode, ResourceStrings.DefaultRowLimit(), queryOptionsNode, Nothing)
                                ' The reply is reloaded as a standalone document so that the data
                                ' element can be found by name, as in the other methods.
                                responseDocument.LoadXml(ResourceStrings.XmlDeclaration() & resultNode.OuterXml)

                                Dim dataElement As XmlElement = responseDocument.DocumentElement.Item(ResourceStrings.DataElement())
                                ' Row attributes carry the column under a prefixed name. With
                                ' InternalFieldName set to Title, the attribute read is the prefix
                                ' followed by Title.
                                Dim attributeName As String = ResourceStrings.AttributePrefix() & fieldName

                                ' Only the first row is examined. A missing row or a missing
                                ' attribute leaves lookupValue empty and sets no error message.
                                For Each rowElement As XmlElement In dataElement.ChildNodes

                                    If rowElement.HasAttribute(attributeName) Then

                                        lookupValue = rowElement.Attributes(attributeName).Value

                                    End If

                                    Exit For

                                Next

                            End If

                        Else

                            ' Non-numeric input is taken as a display value. LookupItemId receives
                            ' it, and any non-empty string it returns clears lookupValue; that
                            ' text is not copied into errorMessage.
                            lookupValue = itemValue

                            If Not String.IsNullOrEmpty(LookupItemId(lookupValue, itemValue)) Then

                                lookupValue = String.Empty

                            End If

                        End If

                    Catch ex As SoapException

                        errorMessage = ex.Detail.InnerText & ResourceStrings.ErrorSeparator() & DisplayName2 & ResourceStrings.ItemValueMessage() & itemValue & ResourceStrings.ErrorMessageEnd()
                        ' Besides the composed message, the SOAP fault log entry records the raw
                        ' item value and the lookup list GUID text.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.QueryListItemValueLogMethod(), errorMessage, itemValue, FieldGuidText)

                    Catch ex As Exception

                        errorMessage = ex.Message & ResourceStrings.ErrorSeparator() & DisplayName2 & ResourceStrings.ItemValueMessage() & itemValue & ResourceStrings.ErrorMessageEnd()
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.QueryListItemValueLogMethod(), errorMessage)

                    Finally

                        If listsService IsNot Nothing Then

                            listsService.Dispose()
                            listsService = Nothing

                        End If

                        requestDocument = Nothing
                        responseDocument = Nothing
                        viewFieldsNode = Nothing
                        queryOptionsNode = Nothing
                        queryNode = Nothing
                        resultNode = Nothing

                    End Try

                Else

                    Try

                        ' In this branch the value is encoded before the numeric test. Only
                        ' numeric input uses the encoded value.
                        fieldName = InternalFieldName
                        encodedValue = HttpUtility.HtmlEncode(itemValue)

                        If Integer.TryParse(itemValue, itemId) Then

                            If String.IsNullOrEmpty(FieldGuidText) OrElse String.IsNullOrEmpty(InternalFieldName) Then

                                errorMessage = ResourceStrings.MissingLookupListMessage() & DisplayName2 & ResourceStrings.ItemValueMessage() & itemValue & ResourceStrings.MissingLookupFieldMessage()

                            Else

                                ' The binding's client service receives the encoded value, the
                                ' site, the lookup list GUID text and the internal field name. It
                                ' produces lookupValue without any request XML being built here.
                                lookupValue = Site.Binding.ClientService.QueryListItemValue(encodedValue, Site, FieldGuidText, InternalFieldName)

                            End If

                        Else

                            ' The non-numeric handling matches the SOAP branch: any non-empty
                            ' string returned by LookupItemId clears the value.
                            lookupValue = itemValue

                            If Not String.IsNullOrEmpty(LookupItemId(lookupValue, itemValue)) Then

                                lookupValue = String.Empty

                            End If

                        End If

                    Catch ex As SoapException

                        errorMessage = ex.Detail.InnerText & ResourceStrings.ErrorSeparator() & DisplayName2 & ResourceStrings.ItemValueMessage() & itemValue & ResourceStrings.ErrorMessageEnd()
                        ' Fault handling and logging mirror the SOAP branch, so callers get the
                        ' same message shape in either mode.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.QueryListItemValueLogMethod(), errorMessage, itemValue, FieldGuidText)

                    Catch ex As Exception

                        errorMessage = ex.Message & ResourceStrings.ErrorSeparator() & DisplayName2 & ResourceStrings.ItemValueMessage() & itemValue & ResourceStrings.ErrorMessageEnd()
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.QueryListItemValueLogMethod(), errorMessage)

                    Finally

                        If listsService IsNot Nothing Then

                            listsService.Dispose()
                            listsService = Nothing

                        End If

                        requestDocument = Nothing
                        responseDocument = Nothing
                        viewFieldsNode = Nothing
                        queryOptionsNode = Nothing
                        queryNode = Nothing
                        resultNode = Nothing

                    End Try

                End If

            End If

            Return errorMessage

        End Function

        ''' <summary>
        ''' Checks the access to the lookup list.
        ''' </summary>
        Friend Function CheckListAccess() As Boolean

            ' Local Declarations
            Dim rowLimit As String
            Dim errorMessage As String
            Dim encodedValue As String
            Dim itemId As String
            Dim listsService As Lists
            Dim queryNode As XmlNode
            Dim queryOptionsNode As XmlNode
            Dim requestDocument As XmlDocument
            Dim responseDocument As XmlDocument
            Dim resultNode As XmlNode
            Dim hasAccess As Boolean = False

            listsService = Nothing
            errorMessage = String.Empty
            encodedValue = String.Empty
            ' rowLimit holds the default row-limit resource. It is also the value compared in the
            ' probe query and the one quoted in the fault message.
            rowLimit = ResourceStrings.DefaultRowLimit()
            itemId = ResourceStrings.NotFoundValue()

            Dim viewFieldsNode As XmlNode

            Try

                ' Without the lookup list's GUID text or internal field name no request is sent,
                ' and False is returned.
                If String.IsNullOrEmpty(FieldGuidText) OrElse String.IsNullOrEmpty(InternalFieldName) Then

                    hasAccess = False

                Else

                    requestDocument = New XmlDocument()
                    responseDocument = New XmlDocument()

                    encodedValue = HttpUtility.HtmlEncode(rowLimit)

                    queryNode = requestDocument.CreateElement(ResourceStrings.QueryElement())
                    ' The probe compares the internal field with the encoded row-limit text. The
                    ' Boolean result depends only on how the request fails, not on the rows
                    ' returned.
                    queryNode.InnerXml = ResourceStrings.FieldQueryStart() & InternalFieldName & ResourceStrings.FieldQueryValue() & encodedValue & ResourceStrings.QueryEnd()

                    viewFieldsNode = requestDocument.CreateElement(ResourceStrings.ViewFieldsElement())
                    viewFieldsNode.InnerXml = ResourceStrings.IdViewFieldsXml()

                    queryOptionsNode = requestDocument.CreateElement(ResourceStrings.QueryOptionsElement())
                    queryOptionsNode.InnerXml = ResourceStrings.LookupQueryOptionsXml()

                    listsService = New Lists()
                    listsService.Url = ListContext.Site.WebUrl & ResourceStrings.ListsServicePath()
                    listsService.Credentials = ListContext.Site.Binding.Credentials
                    ListContext.Site.Binding.ConfigureProxy(listsService, ListContext.Site.WebUrl)

                    ' Excecute request to read the lookup list
                    resultNode = listsService.GetListItems(FieldGuidText, Nothing, queryNode, viewFieldsNode, ResourceStrings.DefaultRowLimit(), queryOptionsNode, Nothing)
                    responseDocument.LoadXml(ResourceStrings.XmlDeclaration() & resultNode.OuterXml)

                    Dim dataElement As XmlElement = responseDocument.DocumentElement.Item(ResourceStrings.DataElement())

                    ' The first row's ID is read into itemId, but the return value is not set from
                    ' it. A request that completes returns False whatever rows come back.
                    For Each rowElement As XmlElement In dataElement.ChildNodes

                        ' If the row has no ID attribute, Attributes returns Nothing and .Value
                        ' throws. The general Catch then leaves hasAccess False.
                        itemId = rowElement.Attributes(ResourceStrings.IdAttribute()).Value
                        Exit For

                    Next

                End If

            Catch ex As SoapException

                ' The fault is logged first, with the server's detail text and the row-limit
                ' value, before its error code is inspected.
                errorMessage = ex.Detail.InnerText & ResourceStrings.ErrorSeparator() & DisplayName2 & ResourceStrings.ItemValueMessage() & rowLimit & ResourceStrings.ErrorMessageEnd()
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.CheckListAccessLogMethod(), errorMessage)

                ' The last child of the fault detail is read as an element, and its text is
                ' compared with the access-denied code. Only that exact match sets True.
                Dim detailElement As XmlElement = CType(ex.Detail.LastChild, XmlElement)

                If detailElement IsNot Nothing Then

                    Dim errorCode As String = detailElement.InnerText

                    If errorCode = ResourceStrings.AccessDeniedCode() Then

                        hasAccess = True

                    End If

                End If

            Catch ex As Exception

                ' Any other exception, including XML parsing or service failures, yields False
                ' with just the exception text logged.
                hasAccess = False
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.CheckListAccessLogMethod(), ex.Message)

            Finally

                If listsService IsNot Nothing Then

                    listsService.Dispose()
                    listsService = Nothing

                End If

                requestDocument = Nothing
                responseDocument = Nothing
                viewFieldsNode = Nothing
                queryOptionsNode = Nothing
                queryNode = Nothing
                resultNode = Nothing

            End Try

            ' True is returned only from the SOAP fault path above; every other path leaves
            ' hasAccess False.
            Return hasAccess

        End Function

#End Region

#End Region

    End Class

End Namespace
