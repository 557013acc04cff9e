' Wraps remote SOAP web services so the rest of the program can read web parts and form pages and
' can create or change site columns, list columns, list items, folders and content types. Every
' method follows one pattern: build a new service proxy, point its Url at the management endpoint
' derived from webUrl, copy credentials, call AssociateCredentialConfiguration, make one service
' call, and dispose the proxy in Finally where one is present. The three read methods log failures
' and hand back an empty or Nothing result. The write methods log a SoapException and rethrow it
' as a RemotingException. Each method depends on the shared m_httpRequestManager field, which
' supplies credentials, the version family and credential configuration.
Imports System.Xml
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.Data
Imports Pelvera.SharePoint.Remoting.FormsManagement
Imports Pelvera.SharePoint.Remoting.WebManagement
Imports Pelvera.SharePoint.Remoting.ListManagement
Imports Pelvera.SharePoint.Remoting.Schema
Imports Pelvera.SharePoint.Remoting.WebPartPagesManagement

Namespace Pelvera.SharePoint.Remoting.RequestManagement
Partial Public Class SoapRequestManager

    ''' <summary>
    ''' Shared by every method here, which dereferences it for Credentials, VersionFamily or
    ''' AssociateCredentialConfiguration, so it must be set before any of them is called.
    ''' </summary>
    Private m_httpRequestManager As HttpRequestManager

#Region "Methods"

    ''' <summary>
    ''' Gets the web part document.
    ''' </summary>
    ''' <param name="webUrl">The web URL.</param>
    ''' <param name="fileUrl">The file URL.</param>
    ''' <param name="id">The id.</param>
    Public Function GetWebPartDocument(ByVal webUrl As String, ByVal fileUrl As String, ByVal id As String) As String

        Dim webPartDocument As String = String.Empty
        ' Declared As Object, so the property sets and the GetWebPart/GetWebPart2 calls below are
        ' bound late and resolved only at run time.
        Dim webPartManager As Object = Nothing
        Try

            webPartManager = New WebPartPagesWebService
            webPartManager.Url = HttpRequestManager.GetManagementUrl(webUrl, HttpRequestManager.SPWebServiceManagementName.WebPart)
            webPartManager.Credentials = m_httpRequestManager.Credentials
            m_httpRequestManager.AssociateCredentialConfiguration(webPartManager, webUrl)

            ' A VersionFamily of 1 or more selects GetWebPart2 with Version3 behaviour. Zero or a
            ' negative value falls back to the older GetWebPart call, and both read shared
            ' storage.
            If Me.m_httpRequestManager.VersionFamily > 0 Then
                ' New Guid(id) throws a FormatException when id is not a GUID string. The general
                ' Catch handles it, so the method returns String.Empty instead of failing.
                webPartDocument = CType(webPartManager.GetWebPart2(fileUrl, New Guid(id), Storage.Shared, SPWebServiceBehavior.Version3), String)
            Else
                webPartDocument = CType(webPartManager.GetWebPart(fileUrl, New Guid(id), Storage.Shared), String)
            End If

        Catch soapException As System.Web.Services.Protocols.SoapException
            ' A SOAP fault's Detail element holds the server's own error text, so that text is
            ' logged when present and the exception message is used otherwise.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "GetWebPartDocument", If(soapException.Detail IsNot Nothing, soapException.Detail.InnerText, soapException.Message))
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "GetWebPartDocument", ex.Message)
        Finally
            ' Runs on success and on failure, so the proxy is released whichever branch ran or
            ' threw.
            If Not webPartManager Is Nothing Then
                webPartManager.Dispose()
            End If
            webPartManager = Nothing
        End Try
        ' String.Empty comes back both on failure and when the service returns an empty document,
        ' so callers cannot tell the two apart from the result alone.
        Return webPartDocument
    End Function

    ''' <summary>
    ''' Retrieves the web parts.
    ''' </summary>
    ''' <param name="webUrl">The web URL.</param>
    ''' <param name="fileUrl">The file URL.</param>
    Public Function GetWebParts(ByVal webUrl As String, ByVal fileUrl As String) As XmlNode

        ' The proxy is built and configured before the Try, so an exception while setting its Url
        ' or credentials reaches the caller instead of being logged.
        Dim webPartManager As WebPartPagesWebService = New WebPartPagesWebService
        webPartManager.Url = HttpRequestManager.GetManagementUrl(webUrl, HttpRequestManager.SPWebServiceManagementName.WebPart)
        webPartManager.Credentials = m_httpRequestManager.Credentials
        m_httpRequestManager.AssociateCredentialConfiguration(webPartManager, webUrl)

        Dim webPartsNode As XmlNode = Nothing
        Try
            ' Uses the same VersionFamily switch as GetWebPartDocument: 1 or more calls the
            ' Version3 properties call, otherwise the older one.
            If Me.m_httpRequestManager.VersionFamily > 0 Then
                webPartsNode = webPartManager.GetWebPartProperties2(fileUrl, Storage.Shared, SPWebServiceBehavior.Version3)
            Else
                webPartsNode = webPartManager.GetWebPartProperties(fileUrl, Storage.Shared)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "GetWebParts", ex.Message)
        End Try
        ' Nothing when the service call failed. Callers must check for it before walking the node.
        Return webPartsNode
    End Function

    ''' <summary>
    ''' Returns the URL of every form page of the list except the NewForm page, each rebased onto
    ''' listUrl. Any failure is logged and the pages gathered so far are returned, so the result can
    ''' be partial or empty but is never Nothing.
    ''' </summary>
    Public Function GetFormPages(ByVal webUrl As String, ByVal listID As String, ByVal listUrl As String) As List(Of String)

        Dim formsManager As Forms = Nothing
        Dim formPagesList As List(Of String) = New List(Of String)
        Dim formsNode As XmlNode
        Try
            formsManager = New FormsManagement.Forms
            formsManager.Url = HttpRequestManager.GetManagementUrl(webUrl, HttpRequestManager.SPWebServiceManagementName.Forms)
            formsManager.Credentials = m_httpRequestManager.Credentials
            m_httpRequestManager.AssociateCredentialConfiguration(formsManager, webUrl)

            ' If the service returns Nothing, reading ChildNodes below raises
            ' NullReferenceException, which the Catch turns into a log entry and an empty list.
            formsNode = formsManager.GetFormCollection(listID)
            Dim listUrlTemp As String = String.Empty
            For Each node As XmlNode In formsNode.ChildNodes
                ' A child without a Type attribute raises NullReferenceException here. That ends
                ' the loop early and keeps only the pages already added.
                If node.Attributes("Type").Value <> "NewForm" Then
                    listUrlTemp = node.Attributes("Url").Value
                    ' Drops everything before the first slash. For example,
                    ' "Lists/Tasks/EditForm.aspx" has its first slash at index 5, giving
                    ' "/Tasks/EditForm.aspx". A Url with no slash makes IndexOf return -1, and
                    ' Substring(-1) throws ArgumentOutOfRangeException.
                    listUrlTemp = listUrlTemp.Substring(listUrlTemp.IndexOf("/"))
                    ' Prefixes the remainder with listUrl, so listUrl "Docs" and the example above
                    ' yield "Docs/Tasks/EditForm.aspx". listUrl is expected without a trailing
                    ' slash, or the result holds two.
                    listUrlTemp = listUrl & listUrlTemp
                    formPagesList.Add(listUrlTemp)
                End If
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPList", "GetFormPages", ex.Message, listUrl)
        End Try
        Return formPagesList
    End Function

    ''' <summary>
    ''' Adds the fields described by fieldDescriptor as site columns through the Webs service and
    ''' returns the service's result element. Only SoapException is caught, so any other error
    ''' reaches the caller unlogged, though Finally still disposes the proxy.
    ''' </summary>
    Friend Function CreateSiteColumns(ByVal webUrl As String, ByVal fieldDescriptor As MethodDescriptor) As System.Xml.XmlElement

        Dim webManager As Webs = Nothing
        Dim listColumnsNode As XmlElement = Nothing
        Dim resultNode As XmlElement = Nothing
        Try
            webManager = New Webs
            webManager.Url = HttpRequestManager.GetManagementUrl(webUrl, HttpRequestManager.SPWebServiceManagementName.Web)
            webManager.Credentials = Me.Credentials
            m_httpRequestManager.AssociateCredentialConfiguration(webManager, webUrl)

            ' Serializes the whole descriptor and keeps only its Fields child element, which is
            ' the shape the service expects for the fields to add.
            listColumnsNode = CType(XmlSerializationManager(Of MethodDescriptor).GetXmlNode(fieldDescriptor, "MethodDescriptor/Fields"), XmlElement)
            ' Only the first argument is filled, so this call adds columns and neither updates nor
            ' deletes any.
            resultNode = CType(webManager.UpdateColumns(listColumnsNode, Nothing, Nothing), XmlElement)

            ' The result XML is logged on success as well. If the service returned Nothing,
            ' OuterXml raises NullReferenceException, which propagates because it is not a
            ' SoapException.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CreateSiteColumns", resultNode.OuterXml)
        Catch soapException As System.Web.Services.Protocols.SoapException
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CreateSiteColumns", soapException.Message, If(soapException.Detail IsNot Nothing, soapException.Detail.InnerText, soapException.Message), webUrl)
            ' Callers see one exception type. Its message is the fault detail text, or the SOAP
            ' message when there is no detail, and the original fault is kept as the inner
            ' exception.
            Throw New RemotingException(If(soapException.Detail IsNot Nothing, soapException.Detail.InnerText, soapException.Message), soapException)
        Finally
            If Not webManager Is Nothing Then
                webManager.Dispose()
                webManager = Nothing
            End If
        End Try
        Return resultNode
    End Function

    ''' <summary>
    ''' Uploads fileContent as an attachment named fileName on item ItemId of the list listGuid. The
    ''' function either returns True or throws, because every failure path leaves by an exception.
    ''' </summary>
    Public Function AddAttachments(ByVal webUrl As String, ByVal listGuid As String, ByVal ItemId As String, ByVal fileName As String, ByVal fileContent() As Byte) As Boolean

        Dim listColumnsNode As XmlElement = Nothing
        Dim listManager As Lists = Nothing
        Dim resultNode As XmlNode = Nothing
        Dim returnValue As Boolean = False
        Try
            listManager = New Lists
            listManager.Url = HttpRequestManager.GetManagementUrl(webUrl, HttpRequestManager.SPWebServiceManagementName.List)
            listManager.Credentials = Me.Credentials
            m_httpRequestManager.AssociateCredentialConfiguration(listManager, webUrl)

            ' No return value from the service is inspected. Reaching the next line is what counts
            ' as success.
            listManager.AddAttachment(listGuid, ItemId, fileName, fileContent)
            returnValue = True
            Return returnValue
        Catch soapException As System.Web.Services.Protocols.SoapException
            ' Logs the fault detail together with webUrl and listGuid before the fault is rethrown
            ' as a RemotingException.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "AddListFields", soapException.Message, If(soapException.Detail IsNot Nothing, soapException.Detail.InnerText, soapException.Message), webUrl, listGuid, Nothing)
            Throw New RemotingException(If(soapException.Detail IsNot Nothing, soapException.Detail.InnerText, soapException.Message), soapException)
        Finally
            If Not listManager Is Nothing Then
                listManager.Dispose()
                listManager = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Unlike CreateListColumns, the caller supplies the field XML already built, and no view
    ''' argument is sent. The service reply is turned into a ListResultSchema.
    ''' </summary>
    Public Function AddListFields(ByVal webUrl As String, ByVal listGuid As String, ByVal fieldNode As XmlElement) As ListResultSchema

        Dim listColumnsNode As XmlElement = Nothing
        Dim listManager As Lists = Nothing
        Dim resultNode As XmlNode = Nothing
        Dim listResultSchema As ListResultSchema = Nothing
        Try

            listManager = New Lists
            listManager.Url = HttpRequestManager.GetManagementUrl(webUrl, HttpRequestManager.SPWebServiceManagementName.List)
            listManager.Credentials = Me.Credentials
            m_httpRequestManager.AssociateCredentialConfiguration(listManager, webUrl)

            listColumnsNode = fieldNode
            ' The field XML goes in the third argument, the slot for fields to add, and the other
            ' change slots stay Nothing.
            resultNode = CType(listManager.UpdateList(listGuid, Nothing, listColumnsNode, Nothing, Nothing, Nothing), XmlElement)

            ' Deserializes the reply into ListResultSchema. A reply that does not match that
            ' schema throws something other than SoapException, which reaches the caller unlogged.
            listResultSchema = CType(XmlSerializationManager(Of ListResultSchema).LoadXml(resultNode), ListResultSchema)

        Catch soapException As System.Web.Services.Protocols.SoapException
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "AddListFields", soapException.Message, If(soapException.Detail IsNot Nothing, soapException.Detail.InnerText, soapException.Message), webUrl, listGuid, Nothing)
            Throw New RemotingException(If(soapException.Detail IsNot Nothing, soapException.Detail.InnerText, soapException.Message), soapException)
        Finally
            If Not listManager Is Nothing Then
                listManager.Dispose()
                listManager = Nothing
            End If
        End Try
        Return listResultSchema
    End Function

    ''' <summary>
    ''' Adds columns to one list rather than to the site. It serializes the descriptor's Fields the
    ''' same way CreateSiteColumns does and passes viewGuid as the final UpdateList argument.
    ''' </summary>
    Friend Function CreateListColumns(ByVal webUrl As String, ByVal listGuid As String, ByVal viewGuid As String, ByVal fieldDescriptor As MethodDescriptor) As ListResultSchema

        Dim listManager As Lists = Nothing
        Dim listColumnsNode As XmlElement = Nothing
        Dim resultNode As XmlElement
        Dim listResultSchema As ListResultSchema = Nothing
        Try
            listManager = New Lists
            listManager.Url = HttpRequestManager.GetManagementUrl(webUrl, HttpRequestManager.SPWebServiceManagementName.List)
            listManager.Credentials = Me.Credentials
            m_httpRequestManager.AssociateCredentialConfiguration(listManager, webUrl)

            ' Same extraction as in CreateSiteColumns, so a descriptor built for site columns can
            ' be reused here.
            listColumnsNode = CType(XmlSerializationManager(Of MethodDescriptor).GetXmlNode(fieldDescriptor, "MethodDescriptor/Fields"), XmlElement)

            ' Fields go in the third argument, which marks them as new. UpdateListColumns differs
            ' only by using the fourth.
            resultNode = CType(listManager.UpdateList(listGuid, Nothing, listColumnsNode, Nothing, Nothing, viewGuid), XmlElement)

            listResultSchema = CType(XmlSerializationManager(Of ListResultSchema).LoadXml(resultNode), ListResultSchema)

        Catch soapException As System.Web.Services.Protocols.SoapException
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CreateListColumns", soapException.Message, If(soapException.Detail IsNot Nothing, soapException.Detail.InnerText, soapException.Message), webUrl, listGuid, viewGuid)
            Throw New RemotingException(If(soapException.Detail IsNot Nothing, soapException.Detail.InnerText, soapException.Message), soapException)
        Finally
            If Not listManager Is Nothing Then
                listManager.Dispose()
                listManager = Nothing
            End If
        End Try
        Return listResultSchema
    End Function

    ''' <summary>
    ''' Changes existing list columns. It differs from CreateListColumns in the descriptor type, the
    ''' serialized path it extracts, and the UpdateList slot it fills.
    ''' </summary>
    Friend Function UpdateListColumns(ByVal webUrl As String, ByVal listGuid As String, ByVal viewGuid As String, ByVal fieldDescriptor As FieldUpdateMethodDescriptor) As ListResultSchema

        Dim listManager As Lists = Nothing
        Dim listColumnsNode As XmlElement = Nothing
        Dim resultNode As XmlElement
        Dim listResultSchema As ListResultSchema = Nothing
        Try
            listManager = New Lists
            listManager.Url = HttpRequestManager.GetManagementUrl(webUrl, HttpRequestManager.SPWebServiceManagementName.List)
            listManager.Credentials = Me.Credentials
            m_httpRequestManager.AssociateCredentialConfiguration(listManager, webUrl)

            ' The path starts at FieldUpdateMethodDescriptor because that is the root element this
            ' descriptor type serializes to. A mismatched root would extract nothing.
            listColumnsNode = CType(XmlSerializationManager(Of FieldUpdateMethodDescriptor).GetXmlNode(fieldDescriptor, "FieldUpdateMethodDescriptor/Fields"), XmlElement)

            ' Fourth argument, the changed-fields slot; the new-fields slot is left Nothing so no
            ' column is added.
            resultNode = CType(listManager.UpdateList(listGuid, Nothing, Nothing, listColumnsNode, Nothing, viewGuid), XmlElement)

            listResultSchema = CType(XmlSerializationManager(Of ListResultSchema).LoadXml(resultNode), ListResultSchema)

        Catch soapException As System.Web.Services.Protocols.SoapException
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "UpdateListColumns", soapException.Message, If(soapException.Detail IsNot Nothing, soapException.Detail.InnerText, soapException.Message), webUrl, listGuid, viewGuid)
            Throw New RemotingException(If(soapException.Detail IsNot Nothing, soapException.Detail.InnerText, soapException.Message), soapException)
        Finally
            If Not listManager Is Nothing Then
                listManager.Dispose()
                listManager = Nothing
            End If
        End Try
        Return listResultSchema
    End Function

    ''' <summary>
    ''' Sends one item command as a batch to UpdateListItems and returns the raw result element
    ''' unparsed. The bulk overload below does the same for several commands in one request.
    ''' </summary>
    Friend Function UpdateListItem(ByVal webUrl As String, ByVal folderPath As String, ByVal listGuid As String, ByVal listVersion As String, ByVal listItem As XMethodListItem) As XmlElement

        Dim listManager As Lists = Nothing
        Dim itemNode As XBatchListItem = Nothing
        Dim resultNode As XmlElement = Nothing
        Dim resultElement As XmlElement
        Try
            listManager = New Lists
            listManager.Url = HttpRequestManager.GetManagementUrl(webUrl, HttpRequestManager.SPWebServiceManagementName.List)
            listManager.Credentials = Me.Credentials
            m_httpRequestManager.AssociateCredentialConfiguration(listManager, webUrl)
            itemNode = New XBatchListItem
            ' CInt accepts only numeric text. For example, "3" gives 3, while "abc" throws
            ' InvalidCastException, which propagates because only SoapException is caught.
            itemNode.ListVersion = CInt(listVersion)
            itemNode.Method = listItem
            ' RootFolder is assigned only for a non-empty path, so Nothing and "" both leave it at
            ' the batch's default.
            If Not String.IsNullOrEmpty(folderPath) Then
                itemNode.RootFolder = folderPath
            End If

            ' An empty path is passed here, unlike the column methods that select a child path,
            ' because the whole serialized batch is what the service receives.
            resultElement = CType(XmlSerializationManager(Of XBatchListItem).GetXmlNode(itemNode, ""), XmlElement)

            resultNode = CType(listManager.UpdateListItems(listGuid, resultElement), XmlElement)

        Catch soapException As System.Web.Services.Protocols.SoapException
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "UpdateListItem", soapException.Message, If(soapException.Detail IsNot Nothing, soapException.Detail.InnerText, soapException.Message), webUrl, folderPath, listGuid, listVersion)
            Throw New RemotingException(If(soapException.Detail IsNot Nothing, soapException.Detail.InnerText, soapException.Message), soapException)
        Finally
            If Not listManager Is Nothing Then
                listManager.Dispose()
                listManager = Nothing
            End If
        End Try
        Return resultNode
    End Function

    ''' <summary>
    ''' Bulk form of UpdateListItem: every command in listItems travels in one batch and one service
    ''' call, sharing the same list version and root folder.
    ''' </summary>
    Friend Function UpdateListItem(ByVal webUrl As String, ByVal folderPath As String, ByVal listGuid As String, ByVal listVersion As String, ByVal listItems As List(Of XMethodListItem)) As XmlElement

        Dim listManager As Lists = Nothing
        Dim itemNode As XBatchListItemEx = Nothing
        Dim resultNode As XmlElement = Nothing
        Dim resultElement As XmlElement
        Try
            listManager = New Lists
            listManager.Url = HttpRequestManager.GetManagementUrl(webUrl, HttpRequestManager.SPWebServiceManagementName.List)
            listManager.Credentials = Me.Credentials
            m_httpRequestManager.AssociateCredentialConfiguration(listManager, webUrl)

            itemNode = New XBatchListItemEx
            itemNode.ListVersion = CInt(listVersion)
            ' The whole list is assigned as the batch's Method, so the commands are sent in the
            ' order listItems holds them.
            itemNode.Method = listItems
            If Not String.IsNullOrEmpty(folderPath) Then
                itemNode.RootFolder = folderPath
            End If

            ' Serialized with the same empty path as the single-item form, using the Ex batch type
            ' that holds a list of commands.
            resultElement = CType(XmlSerializationManager(Of XBatchListItemEx).GetXmlNode(itemNode, ""), XmlElement)
            resultNode = CType(listManager.UpdateListItems(listGuid, resultElement), XmlElement)
        Catch soapException As System.Web.Services.Protocols.SoapException
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "UpdateListItem bulk", soapException.Message, If(soapException.Detail IsNot Nothing, soapException.Detail.InnerText, soapException.Message), webUrl, folderPath, listGuid, listVersion)
            Throw New RemotingException(If(soapException.Detail IsNot Nothing, soapException.Detail.InnerText, soapException.Message), soapException)
        Finally
            If Not listManager Is Nothing Then
                listManager.Dispose()
                listManager = Nothing
            End If
        End Try
        Return resultNode
    End Function

    ''' <summary>
    ''' Builds a single "New" command with five fields and sends it through UpdateListItems. Unlike
    ''' UpdateListItem, it sets no list version or RootFolder, and the parent path travels in the
    ''' FileRef field.
    ''' </summary>
    Friend Function CreateFolder(ByVal webUrl As String, ByVal folderPath As String, ByVal listGuid As String, ByVal newFolderUrl As String, ByVal listContentTypeId As String) As XmlElement

        Dim listManager As Lists = Nothing
        Dim resultNode As XmlElement = Nothing
        Dim folderNode As XBatchListItem = Nothing
        Try
            listManager = New Lists
            listManager.Url = HttpRequestManager.GetManagementUrl(webUrl, HttpRequestManager.SPWebServiceManagementName.List)
            listManager.Credentials = Me.Credentials
            m_httpRequestManager.AssociateCredentialConfiguration(listManager, webUrl)

            folderNode = New XBatchListItem
            folderNode.Method = New XMethodListItem
            ' ID 1 labels the only command in this batch so that its entry in the result can be
            ' matched to it.
            folderNode.Method.ID = 1
            folderNode.Method.Cmd = "New"
            ' newFolderUrl is used for both BaseName and Title, so the new item's name and title
            ' are the same text.
            folderNode.Method.Field.Add(New XFieldListItem("BaseName", newFolderUrl))
            folderNode.Method.Field.Add(New XFieldListItem("Title", newFolderUrl))
            folderNode.Method.Field.Add(New XFieldListItem("ContentType", listContentTypeId))
            ' FSObjType is sent as the string "1", like every other field value here.
            folderNode.Method.Field.Add(New XFieldListItem("FSObjType", "1"))
            folderNode.Method.Field.Add(New XFieldListItem("FileRef", folderPath))

            Dim folderElement As System.Xml.XmlElement
            folderElement = CType(XmlSerializationManager(Of XBatchListItem).GetXmlNode(folderNode, ""), XmlElement)

            ' The raw result element is returned unparsed, so per-command errors inside it are
            ' left for the caller to inspect.
            resultNode = CType(listManager.UpdateListItems(listGuid, folderElement), XmlElement)

        Catch soapException As System.Web.Services.Protocols.SoapException
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CreateFolder", If(soapException.Detail IsNot Nothing, soapException.Detail.InnerText, soapException.Message), webUrl, listGuid, newFolderUrl, folderPath)
            Throw New RemotingException(If(soapException.Detail IsNot Nothing, soapException.Detail.InnerText, soapException.Message), soapException)
        Finally
            If Not listManager Is Nothing Then
                listManager.Dispose()
                listManager = Nothing
            End If
        End Try
        Return resultNode
    End Function

    ''' <summary>
    ''' Creates a content type on list listGuid from the descriptor's field references and content
    ''' type XML. The returned string is whatever the service sends back, and it is also logged.
    ''' </summary>
    Friend Function CreateListContentType(ByVal webUrl As String, ByVal listGuid As String, ByVal listContentTypeId As String, ByVal newContentType As Boolean, ByVal contentTypeDescriptor As ContentTypeMethodDescriptor) As String

        Dim listColumnsNode As XmlElement = Nothing
        Dim listManager As Lists = Nothing
        Dim contentTypesNode As XmlElement = Nothing
        Dim returnValue As String = String.Empty
        Try
            listManager = New Lists
            listManager.Url = HttpRequestManager.GetManagementUrl(webUrl, HttpRequestManager.SPWebServiceManagementName.List)
            listManager.Credentials = Me.Credentials
            m_httpRequestManager.AssociateCredentialConfiguration(listManager, webUrl)

            ' The descriptor is serialized twice, once for each child path, because the service
            ' takes the field references and the content type properties as separate elements.
            listColumnsNode = CType(XmlSerializationManager(Of ContentTypeMethodDescriptor).GetXmlNode(contentTypeDescriptor, "ContentTypeMethodDescriptor/FieldRefs"), XmlElement)
            contentTypesNode = CType(XmlSerializationManager(Of ContentTypeMethodDescriptor).GetXmlNode(contentTypeDescriptor, "ContentTypeMethodDescriptor/ContentTypes"), XmlElement)

            ' The parent id is fixed at "0x01". newContentType.ToString sends "True" or "False" as
            ' text.
            returnValue = listManager.CreateContentType(listGuid, listContentTypeId, "0x01", listColumnsNode, contentTypesNode, newContentType.ToString)

            ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CreateListContentType", returnValue)
        Catch soapException As System.Web.Services.Protocols.SoapException
            ' Logs listContentTypeId and the newContentType flag along with the fault before the
            ' fault is rethrown as a RemotingException.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CreateFolder", soapException.Message, If(soapException.Detail IsNot Nothing, soapException.Detail.InnerText, soapException.Message), webUrl, listGuid, listContentTypeId, newContentType)
            Throw New RemotingException(If(soapException.Detail IsNot Nothing, soapException.Detail.InnerText, soapException.Message), soapException)
        Finally
            If Not listManager Is Nothing Then
                listManager.Dispose()
                listManager = Nothing
            End If
        End Try
        Return returnValue
    End Function

    ''' <summary>
    ''' Site-level form of CreateListContentType through the Webs service. It uses the same two
    ''' serialized elements and fixed parent id but takes no list guid or boolean flag.
    ''' </summary>
    Friend Function CreateSiteContentType(ByVal webUrl As String, ByVal listContentTypeId As String, ByVal contentTypeDescriptor As ContentTypeMethodDescriptor) As String

        Dim listColumnsNode As XmlElement = Nothing
        Dim contentTypesNode As XmlElement = Nothing
        Dim returnValue As String = String.Empty
        Dim webManager As Webs = Nothing
        Try
            webManager = New Webs
            webManager.Url = HttpRequestManager.GetManagementUrl(webUrl, HttpRequestManager.SPWebServiceManagementName.Web)
            webManager.Credentials = Me.Credentials
            m_httpRequestManager.AssociateCredentialConfiguration(webManager, webUrl)

            listColumnsNode = CType(XmlSerializationManager(Of ContentTypeMethodDescriptor).GetXmlNode(contentTypeDescriptor, "ContentTypeMethodDescriptor/FieldRefs"), XmlElement)
            contentTypesNode = CType(XmlSerializationManager(Of ContentTypeMethodDescriptor).GetXmlNode(contentTypeDescriptor, "ContentTypeMethodDescriptor/ContentTypes"), XmlElement)

            ' The Webs call has no list argument, so the content type is created for the site that
            ' webUrl resolves to.
            returnValue = webManager.CreateContentType(listContentTypeId, "0x01", listColumnsNode, contentTypesNode)
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CreateSiteContentType", returnValue)
        Catch soapException As System.Web.Services.Protocols.SoapException
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CreateSiteContentType", soapException.Message, If(soapException.Detail IsNot Nothing, soapException.Detail.InnerText, soapException.Message), webUrl, listContentTypeId)
            Throw New RemotingException(If(soapException.Detail IsNot Nothing, soapException.Detail.InnerText, soapException.Message), soapException)
        Finally
            If Not webManager Is Nothing Then
                webManager.Dispose()
                webManager = Nothing
            End If
        End Try
        ' Returns String.Empty only when the service itself returned an empty string, because
        ' every failure leaves by an exception.
        Return returnValue
    End Function

#End Region

End Class
End Namespace
