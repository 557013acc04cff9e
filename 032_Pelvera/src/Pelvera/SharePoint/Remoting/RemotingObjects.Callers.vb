' Members of the remote object classes under the names their own files call them by. Each hands
' on to the step that the class holds under another name; the view parser and the web part
' constructors read the view and web part XML that the services return.
Imports System.IO
Imports System.Xml
Imports Microsoft.SharePoint.Client
Imports Pelvera.SharePoint.Remoting.RequestManagement

Namespace Pelvera.SharePoint.Remoting

    Partial Public Class SPView

        Friend Sub New(ByVal title As String, ByVal viewId As String, ByVal isDefaultView As Boolean, ByVal list As SPList, ByVal isRecursiveAll As Boolean)
            SetDefaultValues()
            ___title = title
            ___id = New Guid(viewId)
            ___isDefault = isDefaultView
            ___recursiveAll = isRecursiveAll
            ___list = list
        End Sub

        ''' <summary>Reads the view's properties from its View element.</summary>
        Private Sub InitializeView(ByVal view As XmlElement)
            If view Is Nothing Then Return
            ___view = view
            If view.HasAttribute("DisplayName") Then ___title = view.GetAttribute("DisplayName")
            If view.HasAttribute("Name") Then ___id = New Guid(view.GetAttribute("Name"))
            If view.HasAttribute("Type") Then ___type = view.GetAttribute("Type")
            If view.HasAttribute("Url") Then ___url = view.GetAttribute("Url")
            ___hidden = String.Equals(view.GetAttribute("Hidden"), "TRUE", StringComparison.OrdinalIgnoreCase)
            ___isDefault = String.Equals(view.GetAttribute("DefaultView"), "TRUE", StringComparison.OrdinalIgnoreCase)
            ___recursiveAll = String.Equals(view.GetAttribute("Scope"), "RecursiveAll", StringComparison.OrdinalIgnoreCase)
            Integer.TryParse(view.GetAttribute("BaseViewID"), ___baseViewID)
            Dim rowLimit As XmlElement = CType(view.SelectSingleNode("*[local-name()='RowLimit']"), XmlElement)
            If rowLimit IsNot Nothing Then
                Integer.TryParse(rowLimit.InnerText, ___rowLimit)
                ___paged = String.Equals(rowLimit.GetAttribute("Paged"), "TRUE", StringComparison.OrdinalIgnoreCase)
            End If
            Dim queryNode As XmlNode = view.SelectSingleNode("*[local-name()='Query']")
            ___query = New SPQuery()
            If queryNode IsNot Nothing Then
                ___queryXml = queryNode.InnerXml
                ___query.Query = queryNode.InnerXml
            End If
            Dim fieldsNode As XmlNode = view.SelectSingleNode("*[local-name()='ViewFields']")
            ___fields = New SPViewFieldCollection(Me)
            If fieldsNode IsNot Nothing Then
                ___query.ViewFields = fieldsNode.InnerXml
                For Each fieldRef As XmlElement In fieldsNode.SelectNodes("*[local-name()='FieldRef']")
                    Dim field As SPField = If(___list Is Nothing, Nothing, ___list.Fields(fieldRef.GetAttribute("Name")))
                    If field IsNot Nothing Then ___fields.Add(field)
                Next
            End If
            Dim viewData As XmlNode = view.SelectSingleNode("*[local-name()='ViewData']")
            If viewData IsNot Nothing Then ___viewData = viewData.InnerXml
            Dim aggregations As XmlNode = view.SelectSingleNode("*[local-name()='Aggregations']")
            If aggregations IsNot Nothing Then ___aggrData = aggregations.OuterXml
        End Sub

    End Class

    Partial Public Class SPFile

        Private Sub LoadFileMetadata()
            LoadMetadata()
        End Sub

        Private Sub LoadWebPartZones(ByVal sourceFile As SPFile)
            m_WebPartZones = sourceFile.ParentWeb.GetWebPartZoneDetails(sourceFile.ParentWeb, sourceFile.Url)
        End Sub

    End Class

    Partial Public Class SPFileVersionCollection

        Friend Sub SetParentFile()
            AssociateFields()
        End Sub

        Friend Sub SetVersionID()
            AssociateMetadataforVersion()
        End Sub

    End Class

    Partial Public Class SPListItemVersionCollection

        Friend Sub LoadVersionFields()
            AssociateFields()
        End Sub

        Friend Sub LoadVersionMetadata()
            AssociateMetadataforVersion()
        End Sub

    End Class

    Partial Public Class SPContentTypeCollection

        Friend Sub LoadContentTypes()
            GetContentTypes()
        End Sub

    End Class

    Partial Public Class SPUserGroup

        Private Function GetGroupMembeersCSOM(ByVal group As Group) As SharePointUserCollection
            Return GetGroupMemeberss(group.Title)
        End Function

    End Class

    Partial Public Class SPFieldCollection

        Friend Sub Add(ByVal field As SPField)
            AddField(field)
        End Sub

    End Class

    Partial Public Class SPWebPartCollection

        Private Sub ClearWebParts()
            InnerList.Clear()
        End Sub

    End Class

    Partial Public Class SPWebPart

        Friend Sub New(ByVal webPartXml As XmlNode, ByVal webPartId As String, ByVal web As SPWeb, ByVal fileUrl As String, ByVal zone As WebPartZoneDetails, ByVal versionType As SPWebPartVersionType)
            Me.New(webPartXml, webPartId, web, fileUrl, versionType)
            _zoneID = zone.ZoneID
            _partOrder = zone.ZoneIndex
            If Not String.IsNullOrEmpty(zone.Title) Then _title = zone.Title
        End Sub

        Friend Sub New(ByVal webPartXml As XmlNode, ByVal webPartId As String, ByVal web As SPWeb, ByVal fileUrl As String, ByVal versionType As SPWebPartVersionType)
            _webpartXml = New XmlDocument()
            _webpartXml.LoadXml(webPartXml.OuterXml)
            _xmlDefinition = webPartXml.OuterXml
            _version = versionType
            Dim key As String = webPartId.Replace("g_", "").Replace("_", "-")
            Try
                _id = New Guid(key)
            Catch ex As FormatException
                _id = Guid.Empty
            End Try
            For Each child As XmlNode In webPartXml.SelectNodes("//*[local-name()='Title' or local-name()='ZoneID' or local-name()='PartOrder']")
                Select Case child.LocalName
                    Case "Title" : _title = child.InnerText
                    Case "ZoneID" : _zoneID = child.InnerText
                    Case "PartOrder" : Integer.TryParse(child.InnerText, _partOrder)
                End Select
            Next
        End Sub

    End Class

    Partial Public Class SPList

        ''' <summary>Reads the list again, so that its version matches the server's.</summary>
        Friend Sub IdentifyVersion()
            Reload()
        End Sub

    End Class

    Partial Public Class SPWeb

        Friend Sub InitializeCSOMContext()
            Me.m_ClientContext = Me.RequestManager.CreateClientContext(Me.Url)
        End Sub

        ''' <summary>Finds the list item ID of the file or folder at a server-relative URL.</summary>
        Friend Sub FindListItemId(ByVal serverRelativeUrl As String, ByRef itemId As Integer)
            Try
                Dim context As ClientContext = Me.RequestManager.CreateClientContext(Me.Url)
                Dim item As ListItem = context.Web.GetFileByServerRelativeUrl(serverRelativeUrl).ListItemAllFields
                context.Load(item)
                context.ExecuteQuery()
                itemId = item.Id
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "bhb", serverRelativeUrl, ex.Message)
            End Try
        End Sub

        Public Function QueryUserInfo(ByVal id As String, ByRef loginName As String) As String
            Return QueryUserID(id, UserIDQueryType.ID, loginName)
        End Function

    End Class

End Namespace

Namespace Pelvera.SharePoint.Remoting.RequestManagement

    Partial Public Class RpcRequestManager

        Friend Function UploadDocument_WithMetadata(ByVal siteUrl As String, ByVal fileUrl As String, ByVal contentStream As Stream, ByVal comment As String, ByRef metadata As System.Collections.Specialized.NameValueCollection, ByRef fileVersion As String, ByVal allowWriteStreamBuffering As Boolean) As Boolean
            Return UploadDoc(siteUrl, fileUrl, contentStream, comment, metadata, fileVersion, allowWriteStreamBuffering)
        End Function

    End Class

    Partial Public Class CSOMRequestManager

        Friend Function GetFileContent(ByVal web As SPWeb, ByVal docUrl As String, ByVal writer As BinaryWriter) As Boolean
            Return OpenBinaryDirect(web, docUrl, writer)
        End Function

    End Class

End Namespace
