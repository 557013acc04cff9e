' Tree nodes for browsing a SharePoint hierarchy: SPQueryNode pairs display text with a query
' string, while SPTreeNode records a node's kind, URLs, GUID and list metadata and picks its image
' from that kind. Both SPTreeNode constructors give the relative URL a leading slash and drop one
' trailing backslash from Url, which then also becomes the tooltip. SetImageInfo refines the image
' once template data is known, and AbsoluteUrl rebuilds a full address from Url, the subsite path
' and RelativeUrl.
Imports System
Imports System.Collections.Generic
Imports System.Globalization
Imports Microsoft.VisualBasic.CompilerServices

Namespace Pelvera.SharePoint.Remoting.UI
Public Class SPQueryNode
    Inherits TreeNode

    Public QueryString As String

    ''' <summary>
    ''' The first argument becomes the visible node text; the second is kept unchanged as
    ''' QueryString.
    ''' </summary>
    Friend Sub New(ByVal subject As String, ByVal group As String)
        MyBase.New(subject)
        Me.QueryString = group
    End Sub
End Class

Partial Public Class SPTreeNode
    Inherits TreeNode

    Public Type As SPTreeNodeType
    Public Url, RelativeUrl As String
    Public Guid As Guid
    Friend Sub New(ByVal treeNodeType As SPTreeNodeType, _
                   ByVal nodeText As String, _
                   ByVal Objectguid As Guid, _
                   ByVal nodeUrl As String, Optional ByVal nodeRelativeUrl As String = "/", Optional ByVal subsiteUrl As String = "/")
        MyBase.New(nodeText)
        Me.ImageIndex = GetImageIndex(treeNodeType)
        Me.SelectedImageIndex = GetImageIndex(treeNodeType)
        Me.Type = treeNodeType
        Me.Url = nodeUrl
        Me.Guid = Objectguid
        ' Guarantees a leading slash so AbsoluteUrl can append it directly: "Lists/Tasks" becomes
        ' "/Lists/Tasks", and "/Lists/Tasks" stays as is.
        Me.RelativeUrl = IIf(nodeRelativeUrl.StartsWith("/"), nodeRelativeUrl, "/" + nodeRelativeUrl)
        _subsiteRelativeUrl = subsiteUrl
        ' Only the final backslash is cut, so "C:\docs\" becomes "C:\docs", and a URL ending in
        ' two backslashes keeps one.
        If Me.Url.EndsWith("\") Then
            Me.Url = Me.Url.Substring(0, Me.Url.LastIndexOf("\"c))
        End If
        Me.ToolTipText = Me.Url
    End Sub

    Dim _listUrl As String = ""
    ''' <summary>
    ''' Constructor for list nodes: besides the common fields it stores the list URL, base type and
    ''' list type, which the first constructor leaves at their defaults of an empty string and -1.
    ''' </summary>
    Friend Sub New(ByVal treeNodeType As SPTreeNodeType, _
                   ByVal nodeText As String, _
                   ByVal Objectguid As Guid, _
                   ByVal nodeUrl As String, ByVal nodeListUrl As String, ByVal listBaseType As Integer, ByVal nodeListType As Integer, Optional ByVal nodeRelativeUrl As String = "/", Optional ByVal subsiteUrl As String = "/")
        MyBase.New(nodeText)
        Me.ImageIndex = GetImageIndex(treeNodeType)
        Me.SelectedImageIndex = GetImageIndex(treeNodeType)
        Me.Type = treeNodeType
        Me.Url = nodeUrl
        Me.Guid = Objectguid
        Me.RelativeUrl = IIf(nodeRelativeUrl.StartsWith("/"), nodeRelativeUrl, "/" + nodeRelativeUrl)
        _subsiteRelativeUrl = subsiteUrl
        _listUrl = nodeListUrl

        Me.BaseType = listBaseType
        Me.ListType = nodeListType

        If Me.Url.EndsWith("\") Then
            Me.Url = Me.Url.Substring(0, Me.Url.LastIndexOf("\"c))
        End If
        Me.ToolTipText = Me.Url
    End Sub


    ''' <summary>
    ''' Represents type as a string value.
    ''' </summary>
    ''' <returns>String</returns>
    ''' <remarks>Nothing is expected from user.</remarks>
    Public Function GetTypeAsString() As String
        ' PortalSite shares the "Virtual Server" label with VirtualServer; None and unlisted kinds
        ' give an empty string.
        Select Case Me.Type
            Case SPTreeNodeType.None
                Return ""
            Case SPTreeNodeType.Root
                Return "Machine"
            Case SPTreeNodeType.Search
                Return "Processing"
            Case SPTreeNodeType.VirtualServer
                Return "Virtual Server"
            Case SPTreeNodeType.PortalSite
                Return "Virtual Server"
            Case SPTreeNodeType.Area
                Return "Area"
            Case SPTreeNodeType.Site
                Return "Site"
            Case SPTreeNodeType.Web
                Return "Web"
            Case SPTreeNodeType.Library
                Return "Library"
            Case SPTreeNodeType.Folder
                Return "Folder"
            Case SPTreeNodeType.File
                Return "File"
            Case SPTreeNodeType.ExternalFile
                Return "External File"
            Case Else
                Return ""
        End Select
    End Function

    Public Sub SetImageInfo(ByVal type As SPTreeNodeType)
        Dim imageIndex As Integer = GetImageIndex(type)
        Me.ImageIndex = imageIndex
        Me.SelectedImageIndex = imageIndex
    End Sub

    ''' <summary>
    ''' Recomputes the image from the node's current Type plus template data. For example, a Web
    ''' node with template 20 gets 4, and one with template 1 and configuration 2 gets 0.
    ''' </summary>
    Public Sub SetImageInfo(ByVal webTemplateId As Integer, Optional ByVal webConfiguration As Integer = -1)
        Dim imageIndex As Integer = GetImageIndex(Me.Type, webTemplateId, webConfiguration)
        Me.ImageIndex = imageIndex
        Me.SelectedImageIndex = imageIndex
    End Sub

    ''' <summary>
    ''' Maps a node kind, optionally refined by a template number and web configuration, to an image
    ''' index. The constructors pass no template, so the -1 defaults apply: Site and Web fall to 3,
    ''' Library to 10 and Area to 8, while None and unlisted kinds get 5.
    ''' </summary>
    Private Function GetImageIndex(ByVal dataType As SPTreeNodeType, Optional ByVal baseTemplate As Integer = -1, Optional ByVal webConfiguration As Integer = -1) As Integer
        Select Case dataType
            Case SPTreeNodeType.Root
                Return 17
            Case SPTreeNodeType.VirtualServer, SPTreeNodeType.PortalSite
                Return 18
            Case SPTreeNodeType.Site, SPTreeNodeType.Web
                Select Case baseTemplate
                    Case 2
                        Return 2
                    Case 20
                        Return 4
                    Case 21
                        Return 9
                    Case Else
                        ' Reached only for templates other than 2, 20 and 21; configuration 2
                        ' overrides the generic site image.
                        Select Case webConfiguration
                            Case 2
                                Return 0
                            Case Else
                                Return 3
                        End Select
                End Select
            Case SPTreeNodeType.Library
                Select Case baseTemplate
                    Case 102
                        Return 31
                    Case 103
                        Return 30
                    Case 104
                        Return 25
                    Case 105
                        Return 26
                    Case 106
                        Return 27
                    Case 107
                        Return 24
                    Case 108
                        Return 28
                    Case 109
                        Return 11
                    Case 1100
                        Return 29
                    Case Else
                        Return 10
                End Select
            Case SPTreeNodeType.Area
                Select Case baseTemplate
                    Case 20
                        Return 4
                    Case Else
                        Return 8
                End Select
            Case SPTreeNodeType.Folder
                Return 32
            Case SPTreeNodeType.File, SPTreeNodeType.ExternalFile
                Return 33
            Case SPTreeNodeType.Search
                Return 12
            Case Else
                Return 5
        End Select
    End Function

    ''' <summary>
    ''' Subsite path that AbsoluteUrl strips from the end of Url; it defaults to "/".
    ''' </summary>
    Private _subsiteRelativeUrl As String

    Public Shared Function SearchNode(ByVal searchText As String) As SPTreeNode
        Return New SPTreeNode(SPTreeNodeType.Search, searchText)
    End Function

    Public ReadOnly Property AbsoluteUrl() As String
        Get
            If Me.Url.EndsWith(_subsiteRelativeUrl, True, CultureInfo.InvariantCulture) = True Then
                Return Me.Url.Remove(Me.Url.LastIndexOf(_subsiteRelativeUrl, StringComparison.InvariantCultureIgnoreCase)) + Me.RelativeUrl
            End If
            ' Url does not end with the subsite path, so RelativeUrl is appended as is.
            Return Me.Url + Me.RelativeUrl
        End Get
    End Property

    Public Property ListUrl As String
        Get
            Return _listUrl
        End Get
        Set(ByVal value As String)
            _listUrl = value
        End Set
    End Property

    ''' <summary>
    ''' Exposed as String but stored in an Integer field, so values convert implicitly in both
    ''' directions. It stays -1 until the list constructor or a setter assigns it.
    ''' </summary>
    Public Property BaseType As String
        Get
            Return _baseType
        End Get
        Set(ByVal value As String)
            _baseType = value
        End Set
    End Property

    Dim _baseType As Integer = -1
    ''' <summary>
    ''' Same String-over-Integer storage as BaseType, also starting at -1.
    ''' </summary>
    Public Property ListType As String
        Get
            Return _listType
        End Get
        Set(ByVal value As String)
            _listType = value
        End Set
    End Property
    Dim _listType As Integer = -1

End Class
End Namespace
