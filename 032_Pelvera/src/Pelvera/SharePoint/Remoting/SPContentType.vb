' Builds an in-memory content type from its XML definition element, keeping the name, ID, group,
' description, version, a cloned copy of the XML, and the column IDs listed under its Fields
' child. The names of required columns are kept in a separate list. The five-argument constructor
' also does two more things. For IDs with the 0x0120D520 prefix, it reads allowed content types
' and default documents from the cloned XML. It then resolves a parent by matching ID prefixes
' against sibling definitions and looking the match up by name in the owning web's ContentTypes
' collection. Failures are logged rather than thrown, so an instance may be only partly filled.
Imports System.Xml
Imports System.Xml.XPath
Imports Pelvera.Windows.Application.Logging
Imports System.Xml.Linq

Namespace Pelvera.SharePoint.Remoting
''' <summary>
''' The SPContentType class defines instances that represent a content type defined in SharePoint server.
''' </summary>
Public Class SPContentType
    ''' <summary>
    ''' One default-document entry, filled by GetDefaultDocuments from the name and idContentType
    ''' attributes of each child element; a missing attribute gives an empty string.
    ''' </summary>
    Public Structure DefaultDocumentInfo
        Public Name As String
        Public ContentTypeId As String

        Friend Sub New(documentName As String, documentContentTypeId As String)
            Me.Name = documentName
            Me.ContentTypeId = documentContentTypeId
        End Sub
    End Structure

    Public Name As String
    Public ID As String
    Public Group As String
    Public Description As String
    Public Version As String
    Public Xml As XmlElement
    ''' <summary>
    ''' Set only by the five-argument constructor through GetParentNode; it stays Nothing for the
    ''' four-argument constructor.
    ''' </summary>
    Public _parent As SPContentType
    ''' <summary>
    ''' Owning web, whose ContentTypes collection GetParentNode uses to turn the matched parent's
    ''' Name attribute into an SPContentType.
    ''' </summary>
    Private objParent As SPWeb = Nothing

    ''' <summary>
    ''' Holds field Name values, while AssociatedColumns holds field ID values; a required field
    ''' without a Name attribute adds an empty string here.
    ''' </summary>
    Public RequiredColumns As New List(Of String)
    Public AssociatedColumns As New List(Of String)
    ''' <summary>
    ''' Replaced as a whole by GetAllowedContentTypes only when at least one id is found; otherwise
    ''' it stays empty.
    ''' </summary>
    Public AllowedContentTypes As New List(Of String)
    Public DefaultDocuments As New List(Of DefaultDocumentInfo)
    ''' <summary>
    ''' Stays True unless a DefaultDocuments element carries an AddSetName value that parses as
    ''' False.
    ''' </summary>
    Public AddSetName As Boolean = True
    ''' <summary>
    ''' Remains empty unless the definition has a cc:Folder element under its root.
    ''' </summary>
    Public TargetName As String = String.Empty

    ''' <summary>
    ''' Reads only the basic attributes and Fields, so Parent, AllowedContentTypes and
    ''' DefaultDocuments keep their defaults. A Nothing ctName or ctId throws at Trim; the outer
    ''' handler catches and logs this, leaving the remaining fields unset.
    ''' </summary>
    Friend Sub New(ByVal ctName As String, ByVal ctId As String, ByVal el As XmlElement, parentWeb As SPWeb)
        Dim FieldsEl As XmlElement = Nothing
        Try
            Me.objParent = parentWeb
            Me.Name = ctName.Trim
            Me.ID = ctId.Trim
            ' The clone is the copy that GetAllowedContentTypes and GetDefaultDocuments later
            ' serialize and parse, so it must be assigned before they run.
            Me.Xml = DirectCast(el.Clone(), XmlElement)
            If el.HasAttribute("Group") Then
                Me.Group = el.GetAttribute("Group")
            End If
            If el.HasAttribute("Description") Then
                Me.Description = el.GetAttribute("Description")
            End If
            If el.HasAttribute("Version") Then
                Me.Version = el.GetAttribute("Version")
            End If

            ' Item returns the first child element named Fields, or Nothing when the definition
            ' has none.
            FieldsEl = el.Item("Fields")

            'Adding asssociated columns to the content type representation
            If Not FieldsEl Is Nothing Then
                Dim isReq As Boolean
                Dim ACName As String
                Dim ACID As String

                For Each FieldsChild As XmlElement In FieldsEl
                    Try
                        ACName = String.Empty
                        ACID = String.Empty
                        If FieldsChild.HasAttribute("Required") Then
                            ' Boolean.Parse accepts only True or False, in any letter case.
                            ' Because Required is read before Name and ID, a value such as "1"
                            ' throws while ACID is still empty, and the field is then skipped
                            ' entirely.
                            isReq = Boolean.Parse(FieldsChild.Attributes("Required").Value)
                        Else
                            isReq = False
                        End If
                        If FieldsChild.HasAttribute("Name") Then
                            ACName = FieldsChild.Attributes("Name").Value
                        End If
                        If FieldsChild.HasAttribute("ID") Then
                            ACID = FieldsChild.Attributes("ID").Value
                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SPContentType", "New", "Preparing content types", ex.Message)
                        isReq = False
                    End Try

                    ' A field is recorded only when it has a non-empty ID, and its name goes into
                    ' RequiredColumns only alongside that ID.
                    If Not String.IsNullOrEmpty(ACID) Then
                        Me.AssociatedColumns.Add(ACID)
                        If isReq Then
                            Me.RequiredColumns.Add(ACName)
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            ' The ID and name are logged first, then the Fields markup if it was reached, to show
            ' which definition failed.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPContentType", "New", ctName, ctId, ex.Message)
            If Not FieldsEl Is Nothing AndAlso FieldsEl.OuterXml IsNot Nothing Then
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPContentType", "New", FieldsEl.OuterXml)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Same attribute and Fields parsing as the other constructor, followed by document-set reading
    ''' and parent resolution. objParent is assigned before GetParentNode, which depends on it.
    ''' </summary>
    Friend Sub New(ByVal ctName As String, ByVal ctId As String, ByVal el As XmlElement, ByVal parentNode As XElement, parentWeb As SPWeb)
        Dim FieldsEl As XmlElement = Nothing
        Try
            Me.Name = ctName.Trim
            Me.ID = ctId.Trim
            Me.Xml = DirectCast(el.Clone(), XmlElement)
            Me.objParent = parentWeb
            If el.HasAttribute("Group") Then
                Me.Group = el.GetAttribute("Group")
            End If
            If el.HasAttribute("Description") Then
                Me.Description = el.GetAttribute("Description")
            End If
            If el.HasAttribute("Version") Then
                Me.Version = el.GetAttribute("Version")
            End If

            FieldsEl = el.Item("Fields")

            'Adding asssociated columns to the content type representation
            If Not FieldsEl Is Nothing Then
                Dim isReq As Boolean
                Dim ACName As String
                Dim ACID As String

                For Each FieldsChild As XmlElement In FieldsEl
                    Try
                        ACName = String.Empty
                        ACID = String.Empty
                        If FieldsChild.HasAttribute("Required") Then
                            isReq = Boolean.Parse(FieldsChild.Attributes("Required").Value)
                        Else
                            isReq = False
                        End If
                        If FieldsChild.HasAttribute("Name") Then
                            ACName = FieldsChild.Attributes("Name").Value
                        End If
                        If FieldsChild.HasAttribute("ID") Then
                            ACID = FieldsChild.Attributes("ID").Value
                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SPContentType", "New", "Preparing content types", ex.Message)
                        isReq = False
                    End Try

                    If Not String.IsNullOrEmpty(ACID) Then
                        Me.AssociatedColumns.Add(ACID)
                        If isReq Then
                            Me.RequiredColumns.Add(ACName)
                        End If
                    End If
                Next
            End If

            ' The comparison ignores case, so an ID beginning 0x0120d520 also triggers both
            ' readers; other IDs keep empty AllowedContentTypes and DefaultDocuments.
            If Me.ID.StartsWith("0x0120D520", StringComparison.InvariantCultureIgnoreCase) Then
                GetAllowedContentTypes()
                GetDefaultDocuments()
            End If

            ' A ContentTypes element whose serialized text equals exactly this string is treated
            ' as having no definitions to search, so no parent is assigned.
            If parentNode.ToString = "<ContentTypes></ContentTypes>" Then
                Me._parent = Nothing
            Else
                Me._parent = GetParentNode(parentNode)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPContentType", "New", ctName, ctId, ex.Message)
            If Not FieldsEl Is Nothing AndAlso FieldsEl.OuterXml IsNot Nothing Then
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPContentType", "New", FieldsEl.OuterXml)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Parses the text held in el's first node as a list of sibling definitions wrapped in a
    ''' ContentTypes root. It then walks backward from the last child to find the one whose ID is
    ''' contained in this ID, and returns the web's content type with that name. Example: with this
    ''' ID 0x010100AB and children 0x01, 0x0101, 0x010100AB, the last child is not shorter and is
    ''' removed, and 0x0101 is then chosen.
    ''' </summary>
    Private Function GetParentNode(ByVal el As XElement) As SPContentType
        Dim contentTypeDoc As XmlDocument
        Dim s As String
        Dim nodeCount As Integer
        Dim contentType As XmlNode
        Dim contentTypeXmlNode As XmlNode = Nothing
        Try
            contentTypeDoc = New XmlDocument
            ' Without a resolver, LoadXml does not fetch external resources that the parsed text
            ' might reference.
            contentTypeDoc.XmlResolver = Nothing
            Dim reader As XmlReader = el.FirstNode.CreateReader()
            reader.MoveToContent()
            ' After MoveToContent, reader.Value is the text of the first node; it must be a string
            ' of content type elements for this wrapped LoadXml to succeed.
            contentTypeDoc.LoadXml("<ContentTypes>" & reader.Value & "</ContentTypes>")
            contentType = contentTypeDoc.SelectSingleNode("/ContentTypes")
            s = Me.ID

            ' The counter only bounds the loop. Each pass either exits or removes one child, so
            ' the search ends before the children run out.
            For nodeCount = contentType.ChildNodes.Count To 1 Step -1
                If contentType.ChildNodes.Count > 1 Then
                    If s.Length > contentType.LastChild.Attributes("ID").Value.Length Then
                        ' Contains matches the candidate ID anywhere in this ID, not only as a
                        ' prefix; the length test keeps an identical ID from matching itself.
                        If s.Contains(contentType.LastChild.Attributes("ID").Value) = True Then
                            contentTypeXmlNode = contentType.LastChild
                            Exit For
                        End If
                    End If
                    contentType.RemoveChild(contentType.LastChild)
                Else
                    ' Once a single child is left, it is taken as the parent without checking its
                    ' ID.
                    contentTypeXmlNode = contentType.FirstChild
                    Exit For
                End If
            Next

            ' For a content type named System, Nothing is returned whatever the search found.
            If Me.Name = "System" Then
                Return Nothing
            End If

            If contentTypeXmlNode IsNot Nothing Then
                ' The indexer compares names case-insensitively and gives Nothing if the web's
                ' collection does not yet hold that name.
                Dim objcontentType = Me.objParent.ContentTypes(contentTypeXmlNode.Attributes("Name").Value)
                Return objcontentType
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPContentType", "GetParentNode", ex.Message)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Parses the cloned XML and collects the id attribute of each AllowedContentType element. That
    ''' element sits in the SOAP namespace under AllowedContentTypes in the allowed-content-types
    ''' namespace, inside XmlDocuments/XmlDocument. Descendants lets XmlDocuments sit at any depth
    ''' below the root.
    ''' </summary>
    Private Sub GetAllowedContentTypes()
        Dim validNamespaceUri = CType("http://schemas.microsoft.com/sharepoint/soap/", XNamespace)
        Dim documents As XDocument = Nothing

        Try
            documents = XDocument.Parse(Me.Xml.OuterXml)

            Dim allowedNamespaceUri = CType("http://schemas.microsoft.com/office/documentsets/allowedcontenttypes", XNamespace)
            Dim allowedContenttypesCollection = documents.Descendants() _
                                                .Elements(validNamespaceUri + "XmlDocuments") _
                                                .Elements(validNamespaceUri + "XmlDocument") _
                                                .Elements(allowedNamespaceUri + "AllowedContentTypes") _
                                                .Elements(validNamespaceUri + "AllowedContentType") _
                                                .Attributes("id").Select(Function(attribute) attribute.Value)

            ' The LINQ query is never Nothing; the Count check only keeps the default empty list
            ' when nothing matched.
            If allowedContenttypesCollection IsNot Nothing AndAlso allowedContenttypesCollection.Count() > 0 Then
                Me.AllowedContentTypes = allowedContenttypesCollection.ToList
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPContentType", "GetAllowedContentTypes", ex.Message)
        Finally
            documents = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Uses XPath with the cc prefix for the SOAP namespace and dd for default documents. Default
    ''' documents are read only when the root cc:ContentType has a cc:Folder child, and then only
    ''' from the first dd:DefaultDocuments element found.
    ''' </summary>
    Private Sub GetDefaultDocuments()
        Dim validNamespaceUri = CType("http://schemas.microsoft.com/office/documentsets/defaultdocuments", XNamespace)

        Try
            Using stream As New System.IO.StringReader(Me.Xml.OuterXml)
                Dim navigator = New XPathDocument(stream).CreateNavigator()
                Dim nm = New XmlNamespaceManager(navigator.NameTable)
                nm.AddNamespace("cc", "http://schemas.microsoft.com/sharepoint/soap/")
                nm.AddNamespace("dd", "http://schemas.microsoft.com/office/documentsets/defaultdocuments")
                Dim xPath As String = "/cc:ContentType/cc:Folder"
                Dim expression = navigator.Compile(xPath)
                expression.SetContext(nm)
                Dim node = navigator.SelectSingleNode(expression)
                If node IsNot Nothing Then
                    Me.TargetName = node.GetAttribute("TargetName", "")
                End If
                If node IsNot Nothing Then
                    Me.TargetName = node.GetAttribute("TargetName", "")
                    xPath = "/cc:ContentType/cc:XmlDocuments/cc:XmlDocument/dd:DefaultDocuments"
                    expression = navigator.Compile(xPath)
                    expression.SetContext(nm)
                    node = navigator.SelectSingleNode(expression)
                    If node IsNot Nothing Then
                        ' A missing attribute yields an empty string. TryParse then fails and
                        ' writes False into AddSetName, which is why AddSetName is set back to
                        ' True on failure.
                        Dim dataStr = node.GetAttribute("AddSetName", "")
                        Me.AddSetName = True
                        If Boolean.TryParse(dataStr, Me.AddSetName) = False Then
                            Me.AddSetName = True
                        End If

                        Dim childIterator = node.SelectChildren(XPathNodeType.Element)
                        ' Count works on a clone of the iterator, so the MoveNext loop still
                        ' starts before the first child element.
                        If childIterator.Count > 0 Then
                            While childIterator.MoveNext()
                                Dim currentNode = childIterator.Current
                                Me.DefaultDocuments.Add(New DefaultDocumentInfo(currentNode.GetAttribute("name", ""), currentNode.GetAttribute("idContentType", "")))
                            End While
                        End If
                    End If
                End If
            End Using
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPContentType", "GetDefaultDocuments", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' The Parent property defines the parent content type used by the content type represented by the 
    ''' current SPContentType class instance object. 
    ''' </summary>
    Public ReadOnly Property Parent() As SPContentType
        Get
            If _parent IsNot Nothing Then
                If objParent.ContentTypes(Me.Name) IsNot Nothing Then
                    Parent = objParent.ContentTypes(Me.Name)
                End If
            End If
            ' The value returned is _parent as the constructor left it, so it is Nothing for the
            ' four-argument constructor or when no parent matched.
            Parent = _parent
        End Get
    End Property

End Class
End Namespace
