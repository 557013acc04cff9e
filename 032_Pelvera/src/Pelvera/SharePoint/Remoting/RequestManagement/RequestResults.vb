' Results that the request managers hand to IRequest callbacks; written from their producers
' (SOAP, CSOM and REST request managers) and their consumers.
Imports System.Xml

Namespace Pelvera.SharePoint.Remoting.RequestManagement

    Public Class RequestResult

        Private ReadOnly _resultType As RequestResultType

        Protected Friend Sub New()
            Me.New(RequestResultType.ObjectItem)
        End Sub

        Protected Friend Sub New(ByVal resultType As RequestResultType)
            _resultType = resultType
        End Sub

        Public ReadOnly Property ResultType() As RequestResultType
            Get
                Return _resultType
            End Get
        End Property

        ' Size of the whole result set that this result belongs to.
        Public Property Count() As Integer

    End Class

    Public Class WebRequestResult
        Inherits RequestResult

        Public Sub New(ByVal title As String, ByVal url As String)
            MyBase.New(RequestResultType.ObjectItem)
            Me.Title = title
            Me.Url = url
        End Sub

        Public ReadOnly Property Title() As String
        Public ReadOnly Property Url() As String

    End Class

    Public Class AreaRequestResult
        Inherits RequestResult

        Public Sub New(ByVal areaGuid As Guid, ByVal areaName As String, ByVal areaUrl As String)
            MyBase.New(RequestResultType.ObjectItem)
            Me.AreaGuid = areaGuid
            Me.AreaName = areaName
            Me.AreaUrl = areaUrl
        End Sub

        Public ReadOnly Property AreaGuid() As Guid
        Public ReadOnly Property AreaName() As String
        Public ReadOnly Property AreaUrl() As String

    End Class

    Public Class ListRequestResult
        Inherits RequestResult

        Public Sub New(ByVal listName As String, ByVal listGuid As String, ByVal listItemNode As String, ByVal rootFolderUrl As String,
                       ByVal webFullUrl As String, ByVal isDocumentLibrary As Boolean, ByVal listTemplateID As Integer, ByVal baseType As Integer)
            MyBase.New(RequestResultType.ObjectItem)
            Me.ListName = listName
            Me.ListGuid = New Guid(listGuid)
            Me.ID = listGuid
            Me.ListItemNode = listItemNode
            Me.RootFolderUrl = rootFolderUrl
            Me.WebFullUrl = webFullUrl
            Me.IsDocumentLibrary = isDocumentLibrary
            Me.ListTemplateID = listTemplateID
            Me.ListType = listTemplateID
            Me.BaseType = baseType
        End Sub

        Public ReadOnly Property ListName() As String
        Public ReadOnly Property ListGuid() As Guid
        Public ReadOnly Property ID() As String
        Public ReadOnly Property ListItemNode() As String
        Public ReadOnly Property RootFolderUrl() As String
        Public ReadOnly Property WebFullUrl() As String
        Public ReadOnly Property IsDocumentLibrary() As Boolean
        Public ReadOnly Property ListTemplateID() As Integer
        Public ReadOnly Property ListType() As Integer
        Public ReadOnly Property BaseType() As Integer

    End Class

    Public Class ListRequestResultEx
        Inherits RequestResult

        Public Sub New(ByVal listXmlNode As XmlNode)
            MyBase.New(RequestResultType.RawXml)
            Me.ListXmlNode = listXmlNode
        End Sub

        Public ReadOnly Property ListXmlNode() As XmlNode

    End Class

    Public Class ViewRequestResult
        Inherits RequestResult

        Public Sub New(ByVal viewName As String, ByVal viewGuid As String, ByVal isDefaultView As Boolean, ByVal isRecursiveAll As Boolean)
            MyBase.New(RequestResultType.ObjectItem)
            Me.ViewName = viewName
            Me.ViewGuid = viewGuid
            Me.IsDefaultView = isDefaultView
            Me.IsRecursiveAll = isRecursiveAll
        End Sub

        Public ReadOnly Property ViewName() As String
        Public ReadOnly Property ViewGuid() As String
        Public ReadOnly Property IsDefaultView() As Boolean
        Public ReadOnly Property IsRecursiveAll() As Boolean

    End Class

    Public Class ViewRequestResultEx
        Inherits RequestResult

        Public Sub New(ByVal viewNode As XmlNode)
            MyBase.New(RequestResultType.RawXml)
            Me.ViewNode = viewNode
        End Sub

        Public ReadOnly Property ViewNode() As XmlNode

    End Class

    Public Class FieldRequestResult
        Inherits RequestResult

        Public Sub New(ByVal internalName As String, ByVal displayName As String, ByVal type As String, ByVal count As Integer)
            MyBase.New(RequestResultType.ObjectItem)
            Me.InternalName = internalName
            Me.DisplayName = displayName
            Me.Type = type
            Me.Count = count
        End Sub

        Public ReadOnly Property InternalName() As String
        Public ReadOnly Property DisplayName() As String
        Public ReadOnly Property Type() As String

    End Class

    Public Class VersionRequestResult
        Inherits RequestResult

        Public Sub New(ByVal versionNode As XmlElement, ByVal properties As Hashtable)
            MyBase.New(RequestResultType.RawXml)
            Me.VersionNode = versionNode
            Me.Properties = properties
        End Sub

        Public Sub New(ByVal fileVersion As Microsoft.SharePoint.Client.FileVersion)
            MyBase.New(RequestResultType.ObjectItem)
            Me.FileVersion = fileVersion
        End Sub

        Public ReadOnly Property VersionNode() As XmlElement
        Public ReadOnly Property Properties() As Hashtable
        Public ReadOnly Property FileVersion() As Microsoft.SharePoint.Client.FileVersion

    End Class

    Public Class ListItemRequestResult
        Inherits RequestResult

        Public Sub New(ByVal itemName As String, ByVal itemTitle As String, ByVal itemUrl As String, ByVal itemID As String, ByVal isFolder As Boolean)
            MyBase.New(RequestResultType.ObjectItem)
            Me.ItemName = itemName
            Me.ItemTitle = itemTitle
            Me.ItemUrl = itemUrl
            Me.ItemID = itemID
            Me.IsFolder = isFolder
        End Sub

        Public ReadOnly Property ItemName() As String
        Public ReadOnly Property ItemTitle() As String
        Public ReadOnly Property ItemUrl() As String
        Public ReadOnly Property ItemID() As String
        Public ReadOnly Property IsFolder() As Boolean
        Public Property ListType() As Integer
        Public Property BaseType() As Integer
        Public Property ListUrl() As String
        Public Property BatchItemCount() As Integer
        Public Property ItemCount() As Integer
        Public Property HasMoreItems() As Boolean
        Public Property ListItemNode() As XmlElement
        Public Property ListItemAllFieldsText() As Dictionary(Of String, String)
        Public Property ListItemAllFields() As Dictionary(Of String, Object)
        Public Property ListItem() As Microsoft.SharePoint.Client.ListItem
        Public Property MetadataSet() As DataSet

        Public ReadOnly Property MetadataTable() As DataTable
            Get
                If MetadataSet Is Nothing OrElse MetadataSet.Tables.Count = 0 Then Return Nothing
                Return MetadataSet.Tables(MetadataSet.Tables.Count - 1)
            End Get
        End Property

        Public ReadOnly Property MetadataSchemaTable() As DataTable
            Get
                If MetadataSet Is Nothing OrElse MetadataSet.Tables.Count = 0 Then Return Nothing
                Return MetadataSet.Tables(0)
            End Get
        End Property

    End Class

    Public Class ListItemRequestResultEx
        Inherits RequestResult

        Public Sub New(ByVal listItemNode As XmlElement)
            MyBase.New(RequestResultType.RawXml)
            Me.ListItemNode = listItemNode
        End Sub

        Public ReadOnly Property ListItemNode() As XmlElement
        Public Property BatchItemCount() As Integer

    End Class

End Namespace
