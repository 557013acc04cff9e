' 027's file browser (Dialogs.FileBrowserForm) casts the nodes of its destination tree (032's SPTreeView) to the other
' version's hashed node type RemoteTreeNode and reads them as ImportForm reads its DestinationTreeNode (its address),
' but its kind by the other version's number: its designer sets the enumeration level to 256 and its Go check accepts a
' node of kind 256 or 128, where ImportForm's designer and check name Library, and Library or Folder. SPTreeNode is
' that node type too.
Imports Pelvera.SharePoint.Remoting.UI

Namespace DestinationTrees

    Public Interface RemoteTreeNode
        Inherits DestinationTreeNode
        ''' <summary>The node's kind by the other version's number.</summary>
        Shadows ReadOnly Property NodeType As Integer
    End Interface

    ''' <summary>The other version's numbers of the node kinds FileBrowserForm names: 256 a library, 128 a folder.</summary>
    Public Module RemoteTreeNodeTypes
        Public Function FromNumber(ByVal value As Integer) As SPTreeNodeType
            Select Case value
                Case 256
                    Return SPTreeNodeType.Library
                Case 128
                    Return SPTreeNodeType.Folder
                Case Else
                    Return CType(value, SPTreeNodeType)
            End Select
        End Function

        Public Function ToNumber(ByVal type As SPTreeNodeType) As Integer
            Select Case type
                Case SPTreeNodeType.Library
                    Return 256
                Case SPTreeNodeType.Folder
                    Return 128
                Case Else
                    Return CInt(type)
            End Select
        End Function
    End Module

End Namespace

Namespace Pelvera.SharePoint.Remoting.UI

    Partial Public Class SPTreeNode
        Implements DestinationTrees.RemoteTreeNode

        Private ReadOnly Property RemoteNodeType As Integer Implements DestinationTrees.RemoteTreeNode.NodeType
            Get
                Return DestinationTrees.RemoteTreeNodeTypes.ToNumber(Type)
            End Get
        End Property
    End Class

End Namespace
