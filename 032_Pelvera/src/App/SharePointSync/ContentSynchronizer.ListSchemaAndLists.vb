' Runs list operations against a SharePoint site through the client object model: reading a list's
' schema XML, creating a list from a definition and applying its settings, enabling folder
' creation, and deleting a list. Each site-facing method opens its own ClientContext from
' site.SiteConnection.yv(site.SiteUrl), and the Using block disposes it. Server work is queued
' with Load or property changes and sent in ExecuteQuery round trips. Most failures are written to
' the active error log and become Nothing, False or an empty URL instead of being rethrown. The
' three XML helpers read attributes from field elements in a schema node.
Imports System.Globalization
Imports System.Xml
Imports Microsoft.SharePoint.Client
Imports Pelvera.Windows.Application.Logging

Namespace App.SharePointSync
Partial Public Class ContentSynchronizer

    ''' <summary>
    ''' Returns the root element of the list's SchemaXml, parsed into a new XmlDocument. listId must
    ''' be a GUID string. A malformed id, a missing list or unparsable XML is logged, and the method
    ''' then returns Nothing.
    ''' </summary>
    Friend Function GetListSchema(ByVal site As SiteManagement.SharePointWeb, ByVal listId As String) As XmlNode


        Try

            Using context As ClientContext = site.SiteConnection.yv(site.SiteUrl)


                Dim rootWeb As Microsoft.SharePoint.Client.Web = context.Web
                context.Load(rootWeb)
                context.ExecuteQuery()

                Dim lists As ListCollection = rootWeb.Lists
                context.Load(lists)
                context.ExecuteQuery()

                Dim spList As Microsoft.SharePoint.Client.List = lists.GetById(New Guid(listId))

                ' Only SchemaXml is requested, so other properties of this list object stay
                ' unloaded.
                context.Load(spList, Function(list) list.SchemaXml)
                context.ExecuteQuery()

                Dim schemaDocument As XmlDocument = New XmlDocument
                schemaDocument.LoadXml(spList.SchemaXml)

                Dim schemaElement As XmlElement = schemaDocument.DocumentElement

                Return schemaElement

            End Using

        Catch ex As Exception

            ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.ead(), SharePointDefinition.ResourceStrings.emb(), ex.Message)

        End Try

        ' Reached only when the Try block threw.
        Return Nothing

    End Function


    ''' <summary>
    ''' Looks for the child node named by ely() and walks its child field elements. It skips any
    ''' field whose egv() flag parses as True and collects the distinct, non-empty efn() values in
    ''' first-seen order. For example, fields A (unflagged), B (flagged) and A (unflagged) yield
    ''' just ["A"]. A failure on one field is logged and the loop moves on. A failure reaching the
    ''' node gives an empty list.
    ''' </summary>
    Private Function CollectAttributeValues(ByVal fldList As XmlNode) As List(Of String)

        Dim values As New List(Of String)


        Try

            If fldList.ChildNodes.Count > 0 Then

                Dim fieldsNode As XmlNode = fldList(SharePointDefinition.ResourceStrings.ely())

                For Each fieldElement As XmlElement In fieldsNode.ChildNodes

                    Try

                        If ReadBooleanAttribute(SharePointDefinition.ResourceStrings.egv(), fieldElement) = False Then

                            Dim attributeValue As String = ReadAttribute(SharePointDefinition.ResourceStrings.efn(), fieldElement)


                            If Not String.IsNullOrEmpty(attributeValue) Then

                                ' List.Contains uses ordinary string equality, so values that
                                ' differ only in letter case are both kept.
                                If Not values.Contains(attributeValue) Then

                                    values.Add(attributeValue)

                                End If

                            End If
                        End If

                    Catch ex As Exception

                        ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.ead(), SharePointDefinition.ResourceStrings.elz(), SharePointDefinition.ResourceStrings.ema(), ex.Message)

                    End Try

                Next

            End If

        Catch ex As Exception

            ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.ead(), SharePointDefinition.ResourceStrings.elz(), ex.Message)

        End Try

        Return values
    End Function

    ''' <summary>
    ''' Returns False when the attribute is absent or its text is not accepted by Boolean.TryParse.
    ''' That method takes "true" or "FALSE" in any letter case, but not "1" or "yes".
    ''' </summary>
    Private Function ReadBooleanAttribute(ByVal attributeName As String, ByVal element As XmlElement) As Boolean

        Dim result As Boolean = False

        Try
            If element.HasAttribute(attributeName) = True Then
                Dim attributeValue As String = element.Attributes(attributeName).Value

                If Boolean.TryParse(attributeValue, result) = False Then
                    result = False
                End If
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.ead(), SharePointDefinition.ResourceStrings.elx(), attributeName, ex.Message)
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Returns an empty string for a missing attribute. It has no handler of its own, so errors
    ''' reach the caller's Try.
    ''' </summary>
    Private Function ReadAttribute(ByVal attributeName As String, ByVal element As XmlElement) As String
        Dim attributeValue As String = String.Empty
        If element.HasAttribute(attributeName) Then
            attributeValue = element.Attributes(attributeName).Value
        End If

        Return attributeValue

    End Function

    ''' <summary>
    ''' Creates the list with a title taken from the last RootUrl segment, so the server derives the
    ''' list URL from that segment. It then applies the definition's settings, restoring the
    ''' definition's title if it differed. listUrl receives the absolute list URL. The result is a
    ''' new ListDefinition built from the server's schema, or Nothing with listUrl empty when the
    ''' work fails.
    ''' </summary>
    Friend Function CreateList(ByVal listDefinition As SiteManagement.ListDefinition, ByVal site As SiteManagement.SharePointWeb, ByVal templateType As Integer, ByVal documentTemplate As String, ByVal featureId As String, ByRef listUrl As String) As SiteManagement.ListDefinition

        Dim titleChanged As Boolean = False

        Using context As ClientContext = site.SiteConnection.yv(site.SiteUrl)


            Dim rootWeb As Microsoft.SharePoint.Client.Web = context.Web
            Dim creationInfo As ListCreationInformation = New ListCreationInformation
            Dim rootUrl As String = listDefinition.RootUrl
            ' Takes the text after the last Ψ() separator once trailing slashes are trimmed. If
            ' the separator is absent, LastIndexOf gives -1 and the whole trimmed URL is used.
            Dim urlListName As String = rootUrl.TrimEnd("/"c).Substring(rootUrl.TrimEnd("/"c).LastIndexOf(SharePointDefinition.ResourceStrings.Ψ()) + 1)
            Dim listTitle As String = listDefinition.ListTitle
            ' The comparison ignores case, so "Tasks" against "tasks" keeps the definition's title
            ' and leaves titleChanged False.
            If String.Equals(urlListName, listTitle, StringComparison.InvariantCultureIgnoreCase) = False Then
                listTitle = urlListName
                titleChanged = True
            End If

            creationInfo.Title = listTitle
            creationInfo.Description = listDefinition.Description
            creationInfo.TemplateFeatureId = New Guid(featureId)

            ' Template type 600 also needs data source properties, copied from the definition.
            If templateType = 600 Then
                Dim dataSourceProperties As New Dictionary(Of String, String)
                dataSourceProperties.Add(SharePointDefinition.ResourceStrings.elp(), listDefinition.UrlPath)
                dataSourceProperties.Add(SharePointDefinition.ResourceStrings.elq(), listDefinition.Subtitle)
                dataSourceProperties.Add(SharePointDefinition.ResourceStrings.elr(), listDefinition.ListName)
                dataSourceProperties.Add(SharePointDefinition.ResourceStrings.els(), listDefinition.OwnerName)
                creationInfo.DataSourceProperties = dataSourceProperties
            End If


            creationInfo.TemplateType = templateType
            Dim documentTemplateType As Integer = -1

            ' For template 101, a numeric documentTemplate such as "121" becomes
            ' DocumentTemplateType. Any other text is treated later as a template URL.
            If (templateType = 101) AndAlso (Integer.TryParse(documentTemplate, documentTemplateType) = True) Then
                creationInfo.DocumentTemplateType = Integer.Parse(documentTemplate)
            Else
                ' A failed Integer.TryParse writes 0 into documentTemplateType. Resetting it to -1
                ' is what lets the check at the URL assignment recognise non-numeric templates.
                documentTemplateType = -1
            End If

            Dim spList As Microsoft.SharePoint.Client.List = Nothing

            Try


                Try


                    ' Permission and server errors are logged and any other error is swallowed. In
                    ' each case spList ends as Nothing, which triggers the lookup by title below.
                    spList = rootWeb.Lists.Add(creationInfo)
                    context.ExecuteQuery()


                Catch unauthorizedEx As Microsoft.SharePoint.Client.ServerUnauthorizedAccessException

                    ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.ead(), SharePointDefinition.ResourceStrings.elt(), SharePointDefinition.ResourceStrings.elu(), unauthorizedEx.Message)

                    spList = Nothing


                Catch serverEx As Microsoft.SharePoint.Client.ServerException

                    ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.ead(), SharePointDefinition.ResourceStrings.elt(), SharePointDefinition.ResourceStrings.elv(), serverEx.Message)

                    spList = Nothing


                Catch ex As Exception

                    spList = Nothing

                End Try

                Try
                    If (templateType = 101) AndAlso (documentTemplateType = -1) Then
                        ' This property change is only queued. It reaches the server with the
                        ' later Update and ExecuteQuery.
                        spList.DocumentTemplateUrl = documentTemplate
                    End If
                Catch ex As Exception

                    ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.ead(), SharePointDefinition.ResourceStrings.elt(), ex.Message)

                End Try

                Try

                    ' When Add failed, for example because the list already exists, the list is
                    ' fetched by the URL-derived title. GetByTitle returns a proxy, so a missing
                    ' list surfaces only at the next ExecuteQuery, where the outer handler catches
                    ' it.
                    If spList Is Nothing Then
                        Dim lists As ListCollection = rootWeb.Lists
                        context.Load(lists)
                        context.ExecuteQuery()
                        spList = lists.GetByTitle(listTitle)
                    End If
                Catch ex As Exception
                End Try

                ' These three properties feed the URL calculation and the survey branch.
                context.Load(spList, Function(list) list.BaseType, Function(list) list.DefaultViewUrl, Function(list) list.ParentWebUrl)
                context.ExecuteQuery()

                Dim viewPath As String = String.Empty

                ' A default view URL ending in the edc() suffix loses its last segment, leaving
                ' the list's folder path. For BaseType 1 definitions, a path ending in eel() loses
                ' one more segment. Any other URL is used as it is.
                If spList.DefaultViewUrl.EndsWith(SharePointDefinition.ResourceStrings.edc(), StringComparison.InvariantCultureIgnoreCase) = True Then
                    viewPath = spList.DefaultViewUrl.Substring(0, spList.DefaultViewUrl.LastIndexOf(SharePointDefinition.ResourceStrings.Ψ(), StringComparison.InvariantCultureIgnoreCase)).Trim()

                    If (listDefinition.BaseType = 1) AndAlso viewPath.EndsWith(SharePointDefinition.ResourceStrings.eel()) Then
                        viewPath = viewPath.Substring(0, viewPath.LastIndexOf(SharePointDefinition.ResourceStrings.Ψ(), StringComparison.InvariantCultureIgnoreCase)).Trim()

                    End If

                Else
                    viewPath = spList.DefaultViewUrl.Trim()

                End If


                ' DefaultViewUrl is server-relative and already contains the parent web path.
                ' Suppose SiteUrl ends in /sites/a and ParentWebUrl is /sites/a. That tail is cut
                ' from SiteUrl (at its last occurrence, ignoring case) before viewPath is
                ' appended, so it is not doubled.
                If site.SiteUrl.EndsWith(spList.ParentWebUrl, True, CultureInfo.InvariantCulture) Then
                    listUrl = String.Concat((site.SiteUrl.Remove(site.SiteUrl.LastIndexOf(spList.ParentWebUrl, StringComparison.InvariantCultureIgnoreCase))), viewPath)
                Else
                    listUrl = String.Concat(site.SiteUrl, viewPath)
                End If

                spList.OnQuickLaunch = listDefinition.OnQuickLaunch



                ' Surveys get only the title restore. Every other list gets the versioning,
                ' moderation and folder settings too.
                If spList.BaseType <> Microsoft.SharePoint.Client.BaseType.Survey Then

                    spList.EnableVersioning = listDefinition.EnableVersioning
                    spList.EnableMinorVersions = listDefinition.EnableMinorVersions


                    spList.DraftVersionVisibility = listDefinition.DraftVisibility

                    spList.ContentTypesEnabled = listDefinition.ContentTypesEnabled


                    ' These template types always get content types enabled, whatever the
                    ' definition says.
                    If (templateType = 130 Or templateType = 108 Or templateType = 851 Or templateType = 480 _
                        Or templateType = 433 Or templateType = 106 Or templateType = 107 Or templateType = 150 Or templateType = 432 Or templateType = 404 Or templateType = 403 Or templateType = 405 Or templateType = 402) Then

                        spList.ContentTypesEnabled = True

                    End If
                    ' Attachments are set only on lists that are not document libraries.
                    If (spList.BaseType <> Microsoft.SharePoint.Client.BaseType.DocumentLibrary) Then
                        spList.EnableAttachments = listDefinition.EnableAttachments
                    End If

                    ' When the context version's jkm is above 1, the definition's folder setting
                    ' is copied. Otherwise only BaseType 1 definitions get folder creation, and
                    ' other lists keep the server default.
                    If CInt(listDefinition.Context.Version.jkm) > 1 Then

                        spList.EnableFolderCreation = listDefinition.EnableFolderCreation

                    ElseIf listDefinition.BaseType = 1 Then

                        spList.EnableFolderCreation = True
                    End If


                    ' The list was created under the URL-derived title. Setting the definition's
                    ' title now changes only the display name, not the URL.
                    If titleChanged = True Then
                        spList.Title = listDefinition.ListTitle
                    End If
                    spList.EnableModeration = listDefinition.EnableModeration
                    spList.ForceCheckout = listDefinition.ForceCheckout
                    ' Update and the reloads go in one round trip, so the SchemaXml read next
                    ' reflects the settings just applied.
                    spList.Update()
                    context.Load(spList)
                    context.Load(spList, Function(list) list.DefaultViewUrl, Function(list) list.SchemaXml)
                    context.ExecuteQuery()


                    Dim schemaDocument As New XmlDocument
                    schemaDocument.LoadXml(spList.SchemaXml)
                    Dim schemaElement As XmlElement = schemaDocument.DocumentElement

                    ' The returned definition comes from the server schema, not from the
                    ' listDefinition that was passed in.
                    Return New SiteManagement.ListDefinition(schemaElement, site)

                Else
                    If titleChanged = True Then
                        spList.Title = listDefinition.ListTitle
                    End If

                    spList.Update()
                    context.Load(spList)
                    context.Load(spList, Function(list) list.DefaultViewUrl, Function(list) list.SchemaXml)
                    context.ExecuteQuery()

                    Dim surveySchemaDocument As New XmlDocument
                    surveySchemaDocument.LoadXml(spList.SchemaXml)
                    Dim surveySchemaElement As XmlElement = surveySchemaDocument.DocumentElement

                    Return New SiteManagement.ListDefinition(surveySchemaElement, site)

                End If


            Catch ex As Exception
                ' Any failure from the lookup onward ends here. listUrl is cleared because it may
                ' already have been set before the failure.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.ead(), SharePointDefinition.ResourceStrings.elw(), ex.Message)
                listUrl = String.Empty
            End Try
        End Using

        ' Reached only after an exception, since both successful branches return earlier.
        Return Nothing

    End Function


    ''' <summary>
    ''' Finds the list by the definition's title and, unless it is a survey or discussion board,
    ''' turns on folder creation. It then flags the definition through MarkContentTypesChanged. A
    ''' failed lookup happens outside the Try and propagates to the caller.
    ''' </summary>
    Public Sub EnableFolderCreationForList(ByVal listDefinition As SiteManagement.ListDefinition, ByVal site As SiteManagement.SharePointWeb)

        Using context As ClientContext = site.SiteConnection.yv(site.SiteUrl)


            Dim rootWeb As Microsoft.SharePoint.Client.Web = context.Web

            Dim spList As Microsoft.SharePoint.Client.List = rootWeb.Lists.GetByTitle(listDefinition.ListTitle)
            context.Load(spList)

            context.ExecuteQuery()

            If ((spList.BaseType <> Microsoft.SharePoint.Client.BaseType.Survey) AndAlso (spList.BaseType <> Microsoft.SharePoint.Client.BaseType.DiscussionBoard)) Then
                Try

                    spList.EnableFolderCreation = True
                    spList.Update()
                    context.ExecuteQuery()

                    listDefinition.MarkContentTypesChanged()

                Catch ex As Exception

                    ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.ead(), SharePointDefinition.ResourceStrings.dxz(), ex.Message)

                End Try
            End If

        End Using

    End Sub

    ''' <summary>
    ''' Finds the list by title and deletes it in a second round trip. It returns True only when
    ''' both round trips succeed, and otherwise logs the error and returns False.
    ''' </summary>
    Friend Function DeleteList(ByVal site As SiteManagement.SharePointWeb, ByVal listTitle As String, ByVal listIdentifier As String) As Boolean

        Dim deleted As Boolean = False

        Using context As ClientContext = site.SiteConnection.yv(site.SiteUrl)

            Try
                Dim spList As Microsoft.SharePoint.Client.List = context.Web.Lists.GetByTitle(listTitle)
                ' Loading first makes a missing title fail before DeleteObject is queued.
                context.Load(spList)
                context.ExecuteQuery()

                spList.DeleteObject()
                context.ExecuteQuery()

                deleted = True

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.ead(), SharePointDefinition.ResourceStrings.dyc(), ex.Message)
                deleted = False

            End Try


        End Using

        Return deleted

    End Function

End Class
End Namespace
