' Wraps SharePoint SOAP web service calls for checking in files, deleting file versions, reading
' and updating site columns, updating list schemas and list items, adding attachments, creating
' content types and adding views. Every method except GetSiteInfo builds a fresh service proxy
' (Lists, Webs, Versions or Views), points it at the service URL that
' SharePointConnection.BuildServiceUrl derives from the site URL, assigns the class's shared
' Credentials and lets _serviceContext add SOAP authentication before the first call. Descriptor
' objects are turned into XML request nodes by XmlSerializationManager.GetXmlNode, with an element
' name from ResourceStrings selecting which part of the descriptor is sent, and list results are
' read back through LoadXml. A SoapException is logged together with its Detail text and rethrown
' as a SharePointException carrying that text, and a Finally block disposes the proxy.
Imports System.Web.Services.Protocols
Imports System.Xml
Imports Pelvera.SharePoint.Remoting.Schema
Imports SharePointDefinition
Imports SiteManagement

Namespace App.SharePointSync

    Partial Public Class ListCollector

#Region "internal CheckInFile()"
        ''' <summary>
        ''' Checks a file in through the Lists service and returns the service's answer. A
        ''' SoapException is rethrown as SharePointException. Any other exception is logged and
        ''' swallowed, so the caller then gets False.
        ''' </summary>
        Friend Function CheckInFile(ByVal siteUrl As String, _
                ByVal fileName As String, _
                ByVal comment As String, _
                ByVal checkInType As Pelvera.SharePoint.Remoting.RequestManagement.CheckInType) As Boolean

            Dim lists As Pelvera.SharePoint.Remoting.ListManagement.Lists = Nothing
            Dim res As Boolean = False

            Try
                lists = New Pelvera.SharePoint.Remoting.ListManagement.Lists()
                lists.Url = SharePointConnection.BuildServiceUrl(siteUrl, SharePointConnection.ManagementType.List)
                lists.Credentials = Credentials

                ' Authentication has to be applied after Url and Credentials are set and before
                ' the first service call, the same order every method here uses.
                _serviceContext.ApplySoapAuthentication(lists, siteUrl)

                Dim virtualPath As String = String.Empty

                'If the virtual path doesn't end with the separator, append one
                If (siteUrl.Trim().EndsWith(ResourceStrings.UrlSeparator())) Then
                    virtualPath = siteUrl + fileName
                Else
                    virtualPath = siteUrl + ResourceStrings.UrlSeparator() + fileName
                End If

                ' The check-in type goes over the wire as text: the enum is converted to its
                ' integer value and formatted with CheckInTypeFormat, so an enum member with value
                ' 1 is sent as 1 formatted through that pattern.
                res = lists.CheckInFile(virtualPath, comment, String.Format(ResourceStrings.CheckInTypeFormat(), CType(checkInType, Integer)))

                ' Returning from inside Try still runs the Finally block, so the proxy is disposed
                ' on the success path as well.
                Return res

            Catch spe As SoapException
                ' The log entry records the SOAP message, the server's detail text and all call
                ' arguments before the exception is wrapped, keeping the original SoapException as
                ' the inner exception.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.ServiceCallContext(), spe.Message, spe.Detail.InnerText, siteUrl, fileName, comment, checkInType)
                Throw New SharePointException(spe.Detail.InnerText, spe)
            Catch ex As Exception
                ' Non-SOAP failures are logged but not rethrown; control falls through to the
                ' final Return with res still False.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.ServiceCallContext(), ex.Message, siteUrl, fileName, comment, checkInType)
            Finally
                ' lists stays Nothing if the constructor itself failed, so disposal is guarded.
                If Not lists Is Nothing Then
                    lists.Dispose()
                    lists = Nothing
                End If
            End Try

            Return res
        End Function
#End Region

#Region "internal DeleteVersions()"
        ''' <summary>
        ''' Deletes each listed version of a file and returns the versions whose deletion failed
        ''' with a SoapException. The caller's list is consumed: each pass takes the first entry and
        ''' removes it, so on a normal exit the list is empty. Example: for "1.0" and "2.0" where
        ''' only "2.0" gets a SOAP fault, the result holds "2.0" and the input list ends up empty.
        ''' </summary>
        Friend Function DeleteVersions(ByVal siteUrl As String, ByVal fileName As String, ByVal listOfVersions As System.Collections.Generic.List(Of String)) As System.Collections.Generic.List(Of String)
            Dim result As New System.Collections.Generic.List(Of String)
            Dim Node As System.Xml.XmlElement = Nothing
            Dim nodeName As System.Xml.XmlElement = Nothing
            Dim response As String = String.Empty

            ' The proxy is created and authenticated outside the Try, so a failure here reaches
            ' the caller instead of being logged.
            Dim version As New Pelvera.SharePoint.Remoting.VersionManagement.Versions()
            version.Url = SharePointConnection.BuildServiceUrl(siteUrl, SharePointConnection.ManagementType.Version)
            version.Credentials = Credentials

            _serviceContext.ApplySoapAuthentication(version, siteUrl)

            Try
                ' A Nothing or empty list skips the loop and returns an empty result.
                While listOfVersions IsNot Nothing AndAlso Not listOfVersions.Count.Equals(0)
                    Dim vrsn As Object = String.Empty

                    Try
                        vrsn = listOfVersions.Item(0)
                        ' The service answer is cast to XmlElement but not inspected; success is
                        ' judged only by the absence of an exception.
                        Node = CType(version.DeleteVersion(fileName, CType(vrsn, String)), XmlElement)
                    Catch spe As SoapException
                        ' Only SOAP faults mark a version as failed; the version is recorded
                        ' before it is removed from the input list below.
                        result.Add(CType(vrsn, String))
                        response = spe.Detail.InnerText
                    Catch ex As Exception
                        ' A non-SOAP error is logged and the version is dropped without being
                        ' added to the result, so the caller cannot tell it from a successful
                        ' deletion.
                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.DeleteVersionsMethod(), ex.Message)
                    End Try
                    ' Removal runs after either outcome, which guarantees the loop advances;
                    ' Remove deletes the first matching entry, which is the item just taken from
                    ' index 0.
                    listOfVersions.Remove(CType(vrsn, String))
                End While
            Catch ex As Exception
                ' An exception escaping the inner handlers ends the loop early; the versions
                ' collected so far are still returned.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.DeleteVersionsMethod(), ex.Message)
            Finally
                version.Dispose()
            End Try

            Return result
        End Function
#End Region

#Region "internal GetColumns()"
        ''' <summary>
        ''' Reads the site's column definitions through the Webs service. A SoapException is
        ''' rethrown as SharePointException without the inner exception; any other exception is
        ''' logged and Nothing is returned.
        ''' </summary>
        Friend Function GetColumns(ByVal siteUrl As String) As System.Xml.XmlElement

            Dim webs As Pelvera.SharePoint.Remoting.WebManagement.Webs = Nothing
            Dim oFields As XmlElement = Nothing

            Try
                webs = New Pelvera.SharePoint.Remoting.WebManagement.Webs()
                webs.Url = SharePointConnection.BuildServiceUrl(siteUrl, SharePointConnection.ManagementType.Web)
                webs.Credentials = Credentials

                _serviceContext.ApplySoapAuthentication(webs, siteUrl)

                oFields = DirectCast(webs.GetColumns(), XmlElement)
            Catch spe As SoapException
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.ServiceCallContext(), spe.Message, spe.Detail.InnerText, siteUrl)
                Throw New SharePointException(spe.Detail.InnerText)
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.ServiceCallContext(), ex.Message, siteUrl)
            Finally
                If Not webs Is Nothing Then
                    webs.Dispose()
                    webs = Nothing
                End If
            End Try

            Return oFields
        End Function
#End Region

#Region "internal GetSiteInfo()"
        ''' <summary>
        ''' Asks the service context's request client for the site version information. Any
        ''' exception is logged and not rethrown, and siteInfo is returned whatever state it was
        ''' left in, starting from Nothing.
        ''' </summary>
        Friend Function GetSiteInfo(ByVal siteUrl As String) As SiteVersion
            Dim siteInfo As SiteVersion = Nothing
            Try
                Me._serviceContext.RequestClient.LoadSiteVersion(siteUrl, True, siteInfo)

            Catch ex As System.Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.GetSiteInfoMethod(), ex.Message)
            End Try

            Return siteInfo
        End Function
#End Region

#Region "internal UpdateColumns()"
        ''' <summary>
        ''' Adds site columns: the descriptor is serialized under the NewFieldsElement name and sent
        ''' as the new-fields argument, with the other two column arguments left as Nothing. The
        ''' service response is logged and returned.
        ''' </summary>
        Friend Function UpdateColumns(ByVal siteUrl As String, ByVal descriptor As Pelvera.SharePoint.Remoting.Schema.MethodDescriptor) As System.Xml.XmlElement
            Dim oFields As XmlElement = Nothing
            Dim res As XmlElement = Nothing
            Dim webs As Pelvera.SharePoint.Remoting.WebManagement.Webs = Nothing
            Try
                webs = New Pelvera.SharePoint.Remoting.WebManagement.Webs()
                webs.Url = SharePointConnection.BuildServiceUrl(siteUrl, SharePointConnection.ManagementType.Web)
                webs.Credentials = Credentials

                _serviceContext.ApplySoapAuthentication(webs, siteUrl)

                oFields = DirectCast(Pelvera.Windows.Application.Data.XmlSerializationManager(Of Pelvera.SharePoint.Remoting.Schema.MethodDescriptor).GetXmlNode(descriptor, ResourceStrings.NewFieldsElement()), XmlElement)
                res = DirectCast(webs.UpdateColumns(oFields, Nothing, Nothing), XmlElement)
                ' The full response XML is logged even on success, which keeps a record of
                ' per-field results.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.UpdateColumnsMethod(), res.OuterXml)
            Catch spe As SoapException
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.UpdateColumnsMethod(), spe.Message, spe.Detail.InnerText, siteUrl)
                Throw New SharePointException(spe.Detail.InnerText, spe)
            Finally
                If Not webs Is Nothing Then
                    webs.Dispose()
                    webs = Nothing
                End If
            End Try
            Return res
        End Function
#End Region

#Region "public AddAttachment()"
        ''' <summary>
        ''' Uploads a byte array as an attachment of one list item. It returns True when the call
        ''' completes; every failure surfaces as an exception, either a SharePointException from a
        ''' SOAP fault or the original exception, so False is never actually returned.
        ''' </summary>
        Public Function AddAttachment(ByVal siteUrl As String, ByVal listName As String, ByVal listItemId As String, ByVal attachmentName As String, ByVal attachment As Byte()) As Boolean
            Dim lists As Pelvera.SharePoint.Remoting.ListManagement.Lists = Nothing
            Dim Node As XmlElement = Nothing
            Dim res As Boolean = False
            Dim xNode As XmlNode = Nothing

            Try
                lists = New Pelvera.SharePoint.Remoting.ListManagement.Lists()
                lists.Url = SharePointConnection.BuildServiceUrl(siteUrl, SharePointConnection.ManagementType.List)
                lists.Credentials = Credentials

                _serviceContext.ApplySoapAuthentication(lists, siteUrl)
                lists.AddAttachment(listName, listItemId, attachmentName, attachment)
                res = True

            Catch spe As SoapException
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.AddAttachmentMethod(), spe.Message, spe.Detail.InnerText, siteUrl, listName)
                Throw New SharePointException(spe.Detail.InnerText, spe)
            Finally
                If Not lists Is Nothing Then
                    lists.Dispose()
                    lists = Nothing
                End If
            End Try

            Return res
        End Function
#End Region

#Region "public UpdateListFromXml()"
        ''' <summary>
        ''' Updates a list schema from caller-built XML: the element is passed unchanged as the
        ''' new-fields argument with no list version, and the result XML is deserialized into a
        ''' ListResultSchema.
        ''' </summary>
        Public Function UpdateListFromXml(ByVal siteUrl As String, ByVal listName As String, ByVal descriptor As XmlElement) As Pelvera.SharePoint.Remoting.Schema.ListResultSchema
            Dim lists As Pelvera.SharePoint.Remoting.ListManagement.Lists = Nothing
            Dim oFields As XmlElement = Nothing
            Dim listDescriptor As XmlNode = Nothing
            Dim result As Pelvera.SharePoint.Remoting.Schema.ListResultSchema = Nothing
            Dim res As XmlElement = Nothing

            Try
                lists = New Pelvera.SharePoint.Remoting.ListManagement.Lists()
                lists.Url = SharePointConnection.BuildServiceUrl(siteUrl, SharePointConnection.ManagementType.List)
                lists.Credentials = Credentials

                _serviceContext.ApplySoapAuthentication(lists, siteUrl)

                oFields = descriptor
                res = DirectCast(lists.UpdateList(listName, Nothing, oFields, Nothing, Nothing, Nothing), XmlElement)

                ' The raw response is not returned; callers only see what LoadXml maps into
                ' ListResultSchema.
                result = Pelvera.Windows.Application.Data.XmlSerializationManager(Of Pelvera.SharePoint.Remoting.Schema.ListResultSchema).LoadXml(res)

            Catch spe As SoapException
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.UpdateListFromXmlMethod(), spe.Message, spe.Detail.InnerText, siteUrl, listName, listDescriptor)
                Throw New SharePointException(spe.Detail.InnerText, spe)
            Finally
                If Not lists Is Nothing Then
                    lists.Dispose()
                    lists = Nothing
                End If
            End Try
            Return result
        End Function
#End Region

#Region "internal UpdateListWithMethod()"
        ''' <summary>
        ''' Adds fields to a list: the descriptor is serialized under NewFieldsElement and sent in
        ''' the new-fields slot of UpdateList, together with the caller's list version.
        ''' </summary>
        Friend Function UpdateListWithMethod(ByVal siteUrl As String, ByVal listName As String, ByVal listVersion As String, ByVal descriptor As Pelvera.SharePoint.Remoting.Schema.MethodDescriptor) As Pelvera.SharePoint.Remoting.Schema.ListResultSchema
            Dim lists As Pelvera.SharePoint.Remoting.ListManagement.Lists = Nothing
            Dim oFields As XmlElement = Nothing
            Dim result As Pelvera.SharePoint.Remoting.Schema.ListResultSchema = Nothing

            Try
                lists = New Pelvera.SharePoint.Remoting.ListManagement.Lists()
                lists.Url = SharePointConnection.BuildServiceUrl(siteUrl, SharePointConnection.ManagementType.List)
                lists.Credentials = Credentials

                _serviceContext.ApplySoapAuthentication(lists, siteUrl)

                oFields = DirectCast(Pelvera.Windows.Application.Data.XmlSerializationManager(Of Pelvera.SharePoint.Remoting.Schema.MethodDescriptor).GetXmlNode(descriptor, ResourceStrings.NewFieldsElement()), XmlElement)
                ' The list version goes in the last argument and lets the service check the
                ' caller's view of the list schema; the property and delete arguments stay
                ' Nothing.
                Dim res As XmlElement = CType(lists.UpdateList(listName, Nothing, oFields, Nothing, Nothing, listVersion), XmlElement)
                result = Pelvera.Windows.Application.Data.XmlSerializationManager(Of Pelvera.SharePoint.Remoting.Schema.ListResultSchema).LoadXml(res)

            Catch spe As SoapException
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.UpdateListMethod(), spe.Message, spe.Detail.InnerText, siteUrl, listName, listVersion)
                Throw New SharePointException(spe.Detail.InnerText, spe)
            Finally
                If Not lists Is Nothing Then
                    lists.Dispose()
                    lists = Nothing
                End If
            End Try

            Return result
        End Function
#End Region

#Region "internal UpdateListWithFieldMethod()"
        ''' <summary>
        ''' Updates existing list fields: unlike UpdateListWithMethod, the descriptor is serialized
        ''' under UpdateFieldsElement and sent in the update-fields slot, the fourth UpdateList
        ''' argument, while the new-fields slot stays Nothing.
        ''' </summary>
        Friend Function UpdateListWithFieldMethod(ByVal siteUrl As String, ByVal listName As String, ByVal listVersion As String, ByVal descriptor As Pelvera.SharePoint.Remoting.Schema.FieldUpdateMethodDescriptor) As Pelvera.SharePoint.Remoting.Schema.ListResultSchema
            Dim lists As Pelvera.SharePoint.Remoting.ListManagement.Lists = Nothing
            Dim oFields As XmlElement = Nothing
            Dim result As Pelvera.SharePoint.Remoting.Schema.ListResultSchema = Nothing

            Try
                lists = New Pelvera.SharePoint.Remoting.ListManagement.Lists()
                lists.Url = SharePointConnection.BuildServiceUrl(siteUrl, SharePointConnection.ManagementType.List)
                lists.Credentials = Credentials

                _serviceContext.ApplySoapAuthentication(lists, siteUrl)

                oFields = DirectCast(Pelvera.Windows.Application.Data.XmlSerializationManager(Of Pelvera.SharePoint.Remoting.Schema.FieldUpdateMethodDescriptor).GetXmlNode(descriptor, ResourceStrings.UpdateFieldsElement()), XmlElement)
                Dim res As XmlElement = CType(lists.UpdateList(listName, Nothing, Nothing, oFields, Nothing, listVersion), XmlElement)
                result = Pelvera.Windows.Application.Data.XmlSerializationManager(Of Pelvera.SharePoint.Remoting.Schema.ListResultSchema).LoadXml(res)

            Catch spe As SoapException
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.UpdateListFieldsMethod(), spe.Message, spe.Detail.InnerText, siteUrl, listName, listVersion)
                ' This wrapper passes only the detail text and does not keep the SoapException as
                ' inner exception.
                Throw New SharePointException(spe.Detail.InnerText)
            Finally
                If Not lists Is Nothing Then
                    lists.Dispose()
                    lists = Nothing
                End If
            End Try

            Return result
        End Function
#End Region

#Region "internal UpdateListItem()"
        ''' <summary>
        ''' Sends a single item operation as a one-method batch through UpdateListItems and returns
        ''' the service's raw result element.
        ''' </summary>
        Friend Function UpdateListItem(ByVal siteUrl As String, ByVal rootFolder As String, ByVal listName As String, ByVal listVersion As String, ByVal methodDescriptor As Pelvera.SharePoint.Remoting.Schema.XMethodListItem) As System.Xml.XmlElement
            Dim lists As Pelvera.SharePoint.Remoting.ListManagement.Lists = Nothing
            Dim listDes As XBatchListItem = Nothing
            Dim res As XmlElement = Nothing

            Try
                lists = New Pelvera.SharePoint.Remoting.ListManagement.Lists()
                lists.Url = SharePointConnection.BuildServiceUrl(siteUrl, SharePointConnection.ManagementType.List)
                lists.Credentials = Credentials

                _serviceContext.ApplySoapAuthentication(lists, siteUrl)

                listDes = New XBatchListItem()
                ' CInt requires listVersion to be numeric; a non-numeric value throws an
                ' InvalidCastException, which is not a SoapException and so goes to the caller
                ' uncaught.
                listDes.ListVersion = CInt(listVersion)
                listDes.Method = methodDescriptor
                ' RootFolder is set only for a non-empty value, so Nothing and an empty string
                ' both leave the batch without a root folder.
                If Not String.IsNullOrEmpty(rootFolder) Then
                    listDes.RootFolder = rootFolder
                End If

                ' An empty element name serializes the whole batch object rather than one of its
                ' parts.
                Dim listDescriptor As XmlElement = DirectCast(Pelvera.Windows.Application.Data.XmlSerializationManager(Of Pelvera.SharePoint.Remoting.Schema.XBatchListItem).GetXmlNode(listDes, ""), XmlElement)
                res = DirectCast(lists.UpdateListItems(listName, listDescriptor), XmlElement)
            Catch spe As SoapException
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.UpdateListItemMethod(), spe.Message, spe.Detail.InnerText, siteUrl, rootFolder, listName, listVersion)
                Throw New SharePointException(spe.Detail.InnerText, spe)
            Finally
                If Not lists Is Nothing Then
                    lists.Dispose()
                    lists = Nothing
                End If
            End Try

            Return res
        End Function
#End Region

#Region "internal UpdateListItemBatch()"
        ''' <summary>
        ''' Same as UpdateListItem but with a list of methods, so all item operations go to the
        ''' server in one UpdateListItems request under the extended batch type.
        ''' </summary>
        Friend Function UpdateListItemBatch(ByVal siteUrl As String, ByVal rootFolder As String, ByVal listName As String, ByVal listVersion As String, ByVal methodDescriptor As System.Collections.Generic.List(Of Pelvera.SharePoint.Remoting.Schema.XMethodListItem)) As System.Xml.XmlElement
            Dim lists As Pelvera.SharePoint.Remoting.ListManagement.Lists = Nothing
            Dim listDes As XBatchListItemEx = Nothing
            Dim res As XmlElement = Nothing

            Try
                lists = New Pelvera.SharePoint.Remoting.ListManagement.Lists()
                lists.Url = SharePointConnection.BuildServiceUrl(siteUrl, SharePointConnection.ManagementType.List)
                lists.Credentials = Credentials

                _serviceContext.ApplySoapAuthentication(lists, siteUrl)

                listDes = New XBatchListItemEx()
                listDes.ListVersion = CInt(listVersion)
                listDes.Method = methodDescriptor
                If Not String.IsNullOrEmpty(rootFolder) Then
                    listDes.RootFolder = rootFolder
                End If

                Dim listDescriptor As XmlElement = DirectCast(Pelvera.Windows.Application.Data.XmlSerializationManager(Of Pelvera.SharePoint.Remoting.Schema.XBatchListItemEx).GetXmlNode(listDes, ""), XmlElement)
                res = DirectCast(lists.UpdateListItems(listName, listDescriptor), XmlElement)
            Catch spe As SoapException
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.UpdateListItemBatchMethod(), spe.Message, spe.Detail.InnerText, siteUrl, rootFolder, listName, listVersion)
                Throw New SharePointException(spe.Detail.InnerText, spe)
            Finally
                If Not lists Is Nothing Then
                    lists.Dispose()
                    lists = Nothing
                End If
            End Try

            Return res
        End Function
#End Region

#Region "internal RunListItemCommand()"
        ''' <summary>
        ''' Runs one item command through UpdateListItems. Before serialization the Method's Cmd is
        ''' set to ResourceStrings.ListItemCommand, so the command the caller set is not what gets
        ''' sent, and no root folder is used.
        ''' </summary>
        Friend Function RunListItemCommand(ByVal siteUrl As String, ByVal listName As String, ByVal listVersion As String, ByVal methodDescriptor As Pelvera.SharePoint.Remoting.Schema.XMethodListItem) As Object
            Dim lists As Pelvera.SharePoint.Remoting.ListManagement.Lists = Nothing
            Dim res As XmlElement = Nothing
            Dim listDes As XBatchListItem = Nothing

            Try
                lists = New Pelvera.SharePoint.Remoting.ListManagement.Lists()
                lists.Url = SharePointConnection.BuildServiceUrl(siteUrl, SharePointConnection.ManagementType.List)
                lists.Credentials = Credentials

                _serviceContext.ApplySoapAuthentication(lists, siteUrl)

                listDes = New XBatchListItem()
                listDes.ListVersion = CInt(listVersion)
                listDes.Method = methodDescriptor
                listDes.Method.Cmd = ResourceStrings.ListItemCommand()
                Dim xmlListDescriptor As XmlElement = DirectCast(Pelvera.Windows.Application.Data.XmlSerializationManager(Of Pelvera.SharePoint.Remoting.Schema.XBatchListItem).GetXmlNode(listDes, ""), XmlElement)
                res = DirectCast(lists.UpdateListItems(listName, xmlListDescriptor), XmlElement)
            Catch spe As SoapException
                ' Unlike the other handlers, this log entry omits spe.Message and records only the
                ' detail text and arguments.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.ListItemCommandMethod(), spe.Detail.InnerText, siteUrl, listName, listVersion)
                Throw New SharePointException(spe.Detail.InnerText, spe)
            Finally
                If Not lists Is Nothing Then
                    lists.Dispose()
                    lists = Nothing
                End If
            End Try

            ' The declared return type is Object, but the value is the XmlElement from the service
            ' or Nothing.
            Return res
        End Function
#End Region

#Region "internal CreateContentType()"
        ''' <summary>
        ''' Creates a list content type derived from the parent id in
        ''' ResourceStrings.ParentContentTypeId. The same descriptor is serialized twice under
        ''' different element names to get the fields node and the properties node, and the id
        ''' string the service returns is logged and returned.
        ''' </summary>
        Friend Function CreateContentType(ByVal siteUrl As String, ByVal listName As String, ByVal displayName As String, ByVal addToView As Boolean, ByVal newDes As Pelvera.SharePoint.Remoting.Schema.ContentTypeMethodDescriptor) As String
            Dim lists As Pelvera.SharePoint.Remoting.ListManagement.Lists = Nothing
            Dim oFields As XmlElement = Nothing
            Dim oOrderFields As XmlElement = Nothing
            Dim response As String = String.Empty

            Try
                lists = New Pelvera.SharePoint.Remoting.ListManagement.Lists()
                lists.Url = SharePointConnection.BuildServiceUrl(siteUrl, SharePointConnection.ManagementType.List)
                lists.Credentials = Credentials

                _serviceContext.ApplySoapAuthentication(lists, siteUrl)

                oFields = DirectCast(Pelvera.Windows.Application.Data.XmlSerializationManager(Of Pelvera.SharePoint.Remoting.Schema.ContentTypeMethodDescriptor).GetXmlNode(newDes, ResourceStrings.ContentTypeFieldsElement()), XmlElement)
                oOrderFields = DirectCast(Pelvera.Windows.Application.Data.XmlSerializationManager(Of Pelvera.SharePoint.Remoting.Schema.ContentTypeMethodDescriptor).GetXmlNode(newDes, ResourceStrings.ContentTypePropertiesElement()), XmlElement)

                ' addToView is sent as Boolean.ToString text, that is True or False.
                response = lists.CreateContentType(listName, displayName, ResourceStrings.ParentContentTypeId(), oFields, oOrderFields, addToView.ToString())
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.CreateContentTypeMethod(), response)
            Catch spe As SoapException
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.CreateContentTypeMethod(), spe.Message, spe.Detail.InnerText, siteUrl, listName, displayName, addToView)
                Throw New SharePointException(spe.Detail.InnerText, spe)
            Finally
                If Not lists Is Nothing Then
                    lists.Dispose()
                    lists = Nothing
                End If
            End Try

            Return response
        End Function
#End Region

#Region "internal CreateWebContentType()"
        ''' <summary>
        ''' Site-level counterpart of CreateContentType: it goes through the Webs service, takes no
        ''' list name and has no add-to-view flag, and otherwise builds the same fields and
        ''' properties nodes from the descriptor.
        ''' </summary>
        Friend Function CreateWebContentType(ByVal siteUrl As String, ByVal displayName As String, ByVal newDes As Pelvera.SharePoint.Remoting.Schema.ContentTypeMethodDescriptor) As String
            Dim webs As Pelvera.SharePoint.Remoting.WebManagement.Webs = Nothing
            Dim oFields As XmlElement = Nothing
            Dim oOrderFields As XmlElement = Nothing
            Dim response As String = String.Empty

            Try
                webs = New Pelvera.SharePoint.Remoting.WebManagement.Webs()
                webs.Url = SharePointConnection.BuildServiceUrl(siteUrl, SharePointConnection.ManagementType.Web)
                webs.Credentials = Credentials

                _serviceContext.ApplySoapAuthentication(webs, siteUrl)

                oFields = DirectCast(Pelvera.Windows.Application.Data.XmlSerializationManager(Of Pelvera.SharePoint.Remoting.Schema.ContentTypeMethodDescriptor).GetXmlNode(newDes, ResourceStrings.ContentTypeFieldsElement()), XmlElement)
                oOrderFields = DirectCast(Pelvera.Windows.Application.Data.XmlSerializationManager(Of Pelvera.SharePoint.Remoting.Schema.ContentTypeMethodDescriptor).GetXmlNode(newDes, ResourceStrings.ContentTypePropertiesElement()), XmlElement)

                response = webs.CreateContentType(displayName, ResourceStrings.ParentContentTypeId(), oFields, oOrderFields)
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.CreateWebContentTypeMethod(), response)
            Catch spe As SoapException
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.CreateWebContentTypeMethod(), spe.Message, spe.Detail.InnerText, siteUrl, displayName)
                Throw New SharePointException(spe.Detail.InnerText, spe)
            Finally
                If Not webs Is Nothing Then
                    webs.Dispose()
                    webs = Nothing
                End If
            End Try

            Return response
        End Function
#End Region

#Region "internal AddView()"
        ''' <summary>
        ''' Creates a view in two calls: AddView creates it with fields, query, row limit, type and
        ''' default flag, then UpdateView applies the same settings plus the aggregations, which the
        ''' AddView call here has no argument for. The AddView response is returned; the UpdateView
        ''' response is kept only in updatedView.
        ''' </summary>
        Friend Function AddView(ByVal siteUrl As String, ByVal listName As String, ByVal viewName As String, ByVal newDes As Pelvera.SharePoint.Remoting.Schema.ViewDescriptor, ByVal listDefinition As ListDefinition) As XmlElement
            Dim views As Pelvera.SharePoint.Remoting.ViewManagement.Views = Nothing
            Dim oFields As XmlElement = Nothing
            Dim oRowLimit As XmlElement = Nothing
            Dim viewNode As XmlElement = Nothing
            Dim res As XmlElement = Nothing
            Dim updatedView As XmlElement = Nothing
            Dim xmlSOCQuery As XmlNode = Nothing
            Dim xmlSOCAgg As XmlNode = Nothing
            Dim xmlDocQ As XmlDocument = Nothing
            Dim viewId As String = Nothing

            Try
                views = New Pelvera.SharePoint.Remoting.ViewManagement.Views()
                views.Url = SharePointConnection.BuildServiceUrl(siteUrl, SharePointConnection.ManagementType.View)
                views.Credentials = Credentials
                _serviceContext.ApplySoapAuthentication(views, siteUrl)

                ' The query and aggregation wrappers live in their own XmlDocument, and only their
                ' InnerXml is filled from the descriptor strings.
                xmlDocQ = New XmlDocument()
                xmlSOCQuery = xmlDocQ.CreateNode(XmlNodeType.Element, ResourceStrings.QueryElement(), "")
                xmlSOCAgg = xmlDocQ.CreateNode(XmlNodeType.Element, ResourceStrings.AggregationsElement(), "")

                viewNode = DirectCast(Pelvera.Windows.Application.Data.XmlSerializationManager(Of Pelvera.SharePoint.Remoting.Schema.ViewDescriptor).GetXmlNode(newDes, ""), XmlElement)
                oFields = DirectCast(Pelvera.Windows.Application.Data.XmlSerializationManager(Of Pelvera.SharePoint.Remoting.Schema.ViewDescriptor).GetXmlNode(newDes, ResourceStrings.ViewFieldsElement()), XmlElement)
                oRowLimit = DirectCast(Pelvera.Windows.Application.Data.XmlSerializationManager(Of Pelvera.SharePoint.Remoting.Schema.ViewDescriptor).GetXmlNode(newDes, ResourceStrings.RowLimitElement()), XmlElement)

                'relay the query to Update view for setting the query property
                xmlSOCQuery.InnerXml = newDes.Query
                If newDes.Aggregations IsNot Nothing AndAlso Not String.IsNullOrEmpty(newDes.Aggregations) Then
                    xmlSOCAgg.InnerXml = newDes.Aggregations
                Else
                    ' With no aggregations, Nothing is sent to UpdateView instead of an empty
                    ' Aggregations element.
                    xmlSOCAgg = Nothing
                End If

                res = DirectCast(views.AddView(listName, viewName, oFields, xmlSOCQuery, oRowLimit, newDes.Type, newDes.MakeViewDefault), XmlElement)
                ' The Name attribute of the AddView response supplies the view id for UpdateView;
                ' without it the attribute lookup returns Nothing and reading Value throws before
                ' the update runs.
                viewId = res.Attributes(ResourceStrings.NameAttribute()).Value

                ' Passing the same query, fields and row limit again together with the
                ' aggregations leaves the created view with all of these settings.
                updatedView = DirectCast(views.UpdateView(listName, viewId, Nothing, xmlSOCQuery, oFields, DirectCast(IIf(xmlSOCAgg Is Nothing, Nothing, xmlSOCAgg), XmlNode), Nothing, oRowLimit), XmlElement)
            Catch spe As SoapException
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.AddViewMethod(), spe.Message, spe.Detail.InnerText, siteUrl, listName, viewName)
                Throw New SharePointException(spe.Detail.InnerText, spe)
            Finally
                If Not views Is Nothing Then
                    views.Dispose()
                    views = Nothing
                End If
            End Try

            Return res
        End Function
#End Region

    End Class

End Namespace
