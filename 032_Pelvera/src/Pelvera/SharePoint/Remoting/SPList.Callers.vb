' SPList members under the names its own files call them by: the list loaded from the list XML
' that the Lists web service returns (the CSOM path is LoadList), and the web part zones of a page.
Imports System.Xml

Namespace Pelvera.SharePoint.Remoting

    Partial Public Class SPList

        Private Shared Function ListAttribute(ByVal listXml As XmlElement, ByVal name As String) As String
            Dim attribute As XmlAttribute = listXml.Attributes(name)
            If attribute Is Nothing Then Return String.Empty
            Return attribute.Value
        End Function

        Private Shared Function ListFlag(ByVal listXml As XmlElement, ByVal name As String) As Boolean
            Return String.Equals(ListAttribute(listXml, name), "True", StringComparison.OrdinalIgnoreCase)
        End Function

        ''' <summary>Loads the list's properties and fields from its list XML.</summary>
        Private Sub LoadListXml(ByVal listXml As XmlElement)
            If listXml Is Nothing Then Return
            Me.m_listXml = listXml
            Integer.TryParse(ListAttribute(listXml, "BaseType"), Me.m_baseType)
            Integer.TryParse(ListAttribute(listXml, "ServerTemplate"), Me.m_serverTemplate)
            Integer.TryParse(ListAttribute(listXml, "ItemCount"), Me.m_itemCount)
            Date.TryParse(ListAttribute(listXml, "Created"), Me.m_created)
            Date.TryParse(ListAttribute(listXml, "Modified"), Me.m_modified)
            Me.m_defaultViewUrl = ListAttribute(listXml, "DefaultViewUrl")
            Me.m_description = ListAttribute(listXml, "Description")
            Me.m_direction = ListAttribute(listXml, "Direction")
            Me.m_docTemplateUrl = ListAttribute(listXml, "DocTemplateUrl")
            Me.m_enableAttachments = ListFlag(listXml, "EnableAttachments")
            Me.m_enableModeration = ListFlag(listXml, "EnableModeration")
            Me.m_enableVersioning = ListFlag(listXml, "EnableVersioning")
            Me.m_enableMinorVersion = ListFlag(listXml, "EnableMinorVersion")
            Me.m_requireCheckOut = ListFlag(listXml, "RequireCheckout")
            Me.m_isHidden = ListFlag(listXml, "Hidden")
            Me.m_multipleDataList = ListFlag(listXml, "MultipleDataList")
            Me.m_imageUrl = ListAttribute(listXml, "ImageUrl")
            Me.m_title = ListAttribute(listXml, "Title")
            Me.m_name = Me.m_title
            Me.m_webFullUrl = ListAttribute(listXml, "WebFullUrl")
            Dim id As String = ListAttribute(listXml, "ID")
            If id.Length > 0 Then Me.m_id = New Guid(id)
            Dim rootFolder As String = ListAttribute(listXml, "RootFolder")
            If rootFolder.Length > 0 Then
                ' As LoadList does from the default view URL: the list folder is the original URL,
                ' and ServerRelativeUrl is one segment above it, or two when that segment is the
                ' web's Lists folder ("/" at the server root).
                Me.m_originalServerRelativeUrl = rootFolder
                Me.m_serverRelativeUrl = rootFolder.Substring(0, Math.Max(rootFolder.LastIndexOf("/"c), 0))
                If Me.m_serverRelativeUrl.EndsWith("/Lists", StringComparison.InvariantCultureIgnoreCase) AndAlso Not String.Equals(Me.m_serverRelativeUrl, Me.m_webFullUrl, StringComparison.InvariantCultureIgnoreCase) Then
                    Me.m_serverRelativeUrl = Me.m_serverRelativeUrl.Substring(0, Me.m_serverRelativeUrl.LastIndexOf("/"c))
                End If
                If Me.m_serverRelativeUrl.Length = 0 Then Me.m_serverRelativeUrl = "/"
                ' And its full address, as LoadList builds it (the object search matches a list by it).
                If ParentWeb.Url.EndsWith(Me.m_webFullUrl, True, System.Globalization.CultureInfo.InvariantCulture) Then
                    Me.m_absoluteUrl = ParentWeb.Url.Remove(ParentWeb.Url.LastIndexOf(Me.m_webFullUrl, StringComparison.InvariantCultureIgnoreCase)) + rootFolder
                Else
                    Me.m_absoluteUrl = ParentWeb.Url + rootFolder
                End If
            End If
            If listXml("Fields") IsNot Nothing Then LoadFields(listXml)
        End Sub

        Private Function PfsbjZ(ByVal web As SPWeb, ByVal pageUrl As String) As List(Of WebPartZoneDetails)
            Return web.GetWebPartZoneDetails(web, pageUrl)
        End Function

    End Class

End Namespace
