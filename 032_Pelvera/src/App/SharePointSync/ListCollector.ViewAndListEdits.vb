Imports System.Net
Imports System.Web.Services.Protocols
Imports System.Xml
Imports Pelvera.SharePoint.Remoting.ListManagement
Imports Pelvera.SharePoint.Remoting.Schema
Imports Pelvera.Windows.Application.Data
Imports Pelvera.Windows.Application.Logging

Namespace App.SharePointSync
    Partial Public Class ListCollector

        ''' <summary>
        ''' Gets the Credentials.
        ''' </summary>
        ''' <value>Type - <see cref="System.Net.ICredentials"></see></value>
        ''' <returns>Returns the Credentials</returns>
        Public ReadOnly Property Credentials As System.Net.ICredentials
            Get
                Return Me._credentials
            End Get
        End Property


#Region " Views "

#Region " Update System View "

        ''' <summary>
        ''' Updates the view using SharePoint web services
        ''' </summary>
        ''' <param name="siteUrl">Specifies the url of the list for which the view has to be updated</param>
        ''' <param name="listID">Specifies the id of the list for which the view has to be updated</param>
        ''' <param name="viewID">Specifies the id of the view that has to be updated</param>
        Friend Function UpdateView(ByVal siteUrl As String, ByVal listID As String, ByVal viewID As String, ByVal viewDescriptor As ViewDescriptor) As Xml.XmlElement
            ' These are declared outside the Try so that Finally can dispose the proxy and the
            ' Return can see the result.
            Dim cs As Pelvera.SharePoint.Remoting.ViewManagement.Views = Nothing
            Dim viewFields As XmlElement = Nothing
            Dim rowLimit As XmlElement = Nothing
            Dim query As XmlElement = Nothing
            Dim updateViewResult As XmlElement = Nothing
            Try
                cs = New Pelvera.SharePoint.Remoting.ViewManagement.Views
                cs.Url = SharePointConnection.BuildServiceUrl(siteUrl, SharePointConnection.ManagementType.View)
                cs.Credentials = Credentials
                _serviceContext.ApplySoapAuthentication(cs, siteUrl)
                Dim viewProperties As XmlElement = XmlSerializationManager(Of ViewDescriptor).GetXmlNode(viewDescriptor, "")
                ' All three elements come from the same descriptor, each selected by its resource
                ' key.
                viewFields = XmlSerializationManager(Of ViewDescriptor).GetXmlNode(viewDescriptor, SharePointDefinition.ResourceStrings.ViewFieldsKey())
                rowLimit = XmlSerializationManager(Of ViewDescriptor).GetXmlNode(viewDescriptor, SharePointDefinition.ResourceStrings.RowLimitKey())
                query = XmlSerializationManager(Of ViewDescriptor).GetXmlNode(viewDescriptor, SharePointDefinition.ResourceStrings.QueryKey())
                ' Arguments go by position in the Views service signature: query fourth, view
                ' fields fifth, row limit eighth.
                updateViewResult = cs.UpdateView(listID, viewID, Nothing, query, viewFields, Nothing, Nothing, rowLimit)
            Catch se As SoapException
                ' Only SoapException is logged and wrapped. Any other failure, such as a transport
                ' error, reaches the caller unchanged and unlogged.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.SharePointWebServiceModule(), SharePointDefinition.ResourceStrings.ErrorWhileUpdatingView(), se.Message, se.Detail.InnerText, siteUrl, listID, viewID)
                ' The server's fault detail becomes the message, and the SoapException is kept as
                ' the inner exception.
                Throw New SiteManagement.SharePointException(se.Detail.InnerText, se)
            Finally
                ' This runs on success and on failure. The Nothing check covers a failure inside
                ' the proxy constructor.
                If (Not cs Is Nothing) Then
                    cs.Dispose()
                    cs = Nothing
                End If
            End Try
            Return updateViewResult
        End Function

#End Region '//Update System view

#Region "Delete View"
        ''' <summary>
        ''' Deletes the view using SharePoint web services
        ''' </summary>
        ''' <param name="siteUrl">Specifies the url of the list containing the view to be deleted</param>
        ''' <param name="listID">Specifies the id of the list containing the view to be deleted</param>
        ''' <param name="viewID">Specifies the id of the view to be deleted</param>
        Friend Function DeleteView(ByVal siteUrl As String, ByVal listID As String, ByVal viewID As String) As Boolean
            ' The method can only return True. A SOAP fault is rethrown as SharePointException, so
            ' False set in the handler never reaches the caller.
            Dim response As Boolean = False
            Dim cs As Pelvera.SharePoint.Remoting.ViewManagement.Views = Nothing
            Try
                cs = New Pelvera.SharePoint.Remoting.ViewManagement.Views
                cs.Url = SharePointConnection.BuildServiceUrl(siteUrl, SharePointConnection.ManagementType.View)
                cs.Credentials = Credentials
                _serviceContext.ApplySoapAuthentication(cs, siteUrl)
                cs.DeleteView(listID, viewID)
                response = True
            Catch se As SoapException
                response = False
                ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.SharePointWebServiceModule(), SharePointDefinition.ResourceStrings.ErrorWhileDeletingView(), se.Message, se.Detail.InnerText, siteUrl, listID, viewID)
                Throw New SiteManagement.SharePointException(se.Detail.InnerText, se)
            Finally
                If (Not cs Is Nothing) Then
                    cs.Dispose()
                    cs = Nothing
                End If
            End Try
            Return response
        End Function


#End Region '//Delete View

#End Region 'Views

#Region " List Management "

#Region "Delete List"
        ''' <summary>
        ''' Deletes the list using SharePoint web services
        ''' </summary>
        ''' <param name="siteUrl">Specifies the url of the site containing the list</param>
        ''' <param name="listID">Specifies the id of the list to be deleted</param>
        ''' <param name="listName">Specifies the name of the list</param>
        Friend Function DeleteList(ByVal siteUrl As String, ByVal listID As String, ByVal listName As String) As Boolean
            Dim lists As Pelvera.SharePoint.Remoting.ListManagement.Lists = Nothing
            Dim response As Boolean = False
            Try
                lists = New Pelvera.SharePoint.Remoting.ListManagement.Lists
                lists.Url = SharePointConnection.BuildServiceUrl(siteUrl, SharePointConnection.ManagementType.List)
                lists.Credentials = Credentials
                _serviceContext.ApplySoapAuthentication(lists, siteUrl)
                lists.DeleteList(listID)
                response = True
            Catch exception As Exception
                response = False
                ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.SharePointWebServiceModule(), SharePointDefinition.ResourceStrings.ErrorWhileDeletingList(), exception.Message)
            Finally
                If (Not lists Is Nothing) Then
                    lists.Dispose()
                    lists = Nothing
                End If
            End Try
            Return response
        End Function
#End Region

#Region "Create List"
        ''' <summary>
        ''' Creates the list using SharePoint web services
        ''' </summary>
        ''' <param name="siteUrl">Specifies the url of the site where the List will be created</param>
        ''' <param name="listName">Specifies the name of the list</param>
        ''' <param name="description">Specifies the description of the list</param>
        ''' <param name="templateID">Specifies the list template from which the list is created</param>
        Friend Function AddList(ByVal siteUrl As String, ByVal listName As String, ByVal description As String, ByVal templateID As Integer) As XmlElement
            Dim lists As Pelvera.SharePoint.Remoting.ListManagement.Lists = Nothing
            Dim response As Xml.XmlElement = Nothing
            Try
                lists = New Pelvera.SharePoint.Remoting.ListManagement.Lists
                lists.Url = SharePointConnection.BuildServiceUrl(siteUrl, SharePointConnection.ManagementType.List)
                lists.Credentials = Credentials
                _serviceContext.ApplySoapAuthentication(lists, siteUrl)
                ' Returns the service's XML description of the new list. A fault throws instead of
                ' leaving this Nothing.
                response = lists.AddList(listName, description, templateID)

            Catch se As SoapException
                ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.SharePointWebServiceModule(), SharePointDefinition.ResourceStrings.ErrorWhileAddingList(), se.Message, se.Detail.InnerText, siteUrl, listName, description)
                Throw New SiteManagement.SharePointException(se.Detail.InnerText, se)
            Finally
                If (Not lists Is Nothing) Then
                    lists.Dispose()
                    lists = Nothing
                End If
            End Try
            Return response
        End Function
#End Region

#Region "Update List"

        ''' <summary>
        ''' Updates the list using SharePoint web services
        ''' </summary>
        ''' <param name="siteUrl">Specifies the url of the site containing the list</param>
        ''' <param name="listID">Specifies the id of the list that has to be updated</param>
        ''' <param name="listName">Specifies the name of the list</param>
        Friend Function UpdateList(ByVal siteUrl As String, ByVal listID As String, ByVal listName As String, ByVal listUpdateDescriptor As ListUpdateDescriptor) As ListResultSchema
            Dim lists As Pelvera.SharePoint.Remoting.ListManagement.Lists = Nothing
            Dim listProperties As Xml.XmlElement = Nothing
            Dim updateListResult As Xml.XmlElement = Nothing
            Dim resultSchema As ListResultSchema = Nothing
            Try
                lists = New Pelvera.SharePoint.Remoting.ListManagement.Lists
                lists.Url = SharePointConnection.BuildServiceUrl(siteUrl, SharePointConnection.ManagementType.List)
                lists.Credentials = Credentials
                _serviceContext.ApplySoapAuthentication(lists, siteUrl)
                ' Only the element under the list-properties key is sent, not the whole serialized
                ' descriptor.
                listProperties = XmlSerializationManager(Of ListUpdateDescriptor).GetXmlNode(listUpdateDescriptor, SharePointDefinition.ResourceStrings.ListPropertiesKey())
                updateListResult = lists.UpdateList(listID, listProperties, Nothing, Nothing, Nothing, listName)
                ' A parse failure here is not a SoapException, so it propagates without being
                ' logged.
                resultSchema = XmlSerializationManager(Of ListResultSchema).LoadXml(updateListResult)

            Catch se As SoapException
                ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.SharePointWebServiceModule(), SharePointDefinition.ResourceStrings.ErrorWhileUpdatingList(), se.Message, se.Detail.InnerText, siteUrl, listID, listName)
                Throw New SiteManagement.SharePointException(se.Detail.InnerText, se)
            Finally
                If (Not lists Is Nothing) Then
                    lists.Dispose()
                    lists = Nothing
                End If
            End Try
            Return resultSchema
        End Function

#End Region '//Update List

#Region "Delete Attachment"
        ''' <summary>
        ''' Deletes the attachments using SharePoint web services
        ''' </summary>
        ''' <param name="siteUrl">Specifies the url of the site containing the list item whose attachment is to be deleted</param>
        ''' <param name="listID">Specifies the id of the list containing the list item whose attachment is to be deleted</param>
        ''' <param name="listItemID">Specifies the id of the list item whose attachment is to be deleted</param>
        ''' <param name="URL">Specifies the url of the attachment file</param>
        Friend Function DeleteAttachment(ByVal siteUrl As String, ByVal listID As String, ByVal listItemID As String, ByVal URL As String) As String
            ' This is never reassigned, so success always returns an empty string. Failure is
            ' signalled only by an exception.
            Dim strResponse As String = String.Empty
            Dim lists As Pelvera.SharePoint.Remoting.ListManagement.Lists = Nothing
            Try
                lists = New Pelvera.SharePoint.Remoting.ListManagement.Lists
                lists.Url = SharePointConnection.BuildServiceUrl(siteUrl, SharePointConnection.ManagementType.List)
                lists.Credentials = Credentials
                _serviceContext.ApplySoapAuthentication(lists, siteUrl)
                lists.DeleteAttachment(listID, listItemID, URL)
            Catch se As SoapException
                ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.SharePointWebServiceModule(), SharePointDefinition.ResourceStrings.ErrorWhileDeletingAttachment(), se.Message, se.Detail.InnerText, siteUrl, listID, listItemID, URL)
                Throw New SiteManagement.SharePointException(se.Detail.InnerText, se)
            Finally
                If (Not lists Is Nothing) Then
                    lists.Dispose()
                    lists = Nothing
                End If
            End Try
            Return strResponse
        End Function
#End Region

#End Region '//List Management

    End Class
End Namespace
