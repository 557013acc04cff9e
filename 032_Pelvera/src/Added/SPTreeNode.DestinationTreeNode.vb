' 027's items dialog (SharePointConnection.ImportForm) casts the nodes of its destination tree (032's SPTreeView) to the
' other version's hashed node type and reads them under its hashed names: the node's kind (Type) and its address
' (AbsoluteUrl, as 015's Path). SPTreeNode is that node type.
Namespace DestinationTrees

    Public Interface DestinationTreeNode
        ReadOnly Property NodeType As Pelvera.SharePoint.Remoting.UI.SPTreeNodeType
        Function GetFullUrl() As String
        Sub Expand()
    End Interface

End Namespace

Namespace Pelvera.SharePoint.Remoting.UI

    Partial Public Class SPTreeNode
        Implements DestinationTrees.DestinationTreeNode

        Private ReadOnly Property DestinationNodeType As SPTreeNodeType Implements DestinationTrees.DestinationTreeNode.NodeType
            Get
                Return Type
            End Get
        End Property

        Private Function DestinationNodeUrl() As String Implements DestinationTrees.DestinationTreeNode.GetFullUrl
            Return AbsoluteUrl
        End Function

        Private Sub ExpandDestinationNode() Implements DestinationTrees.DestinationTreeNode.Expand
            MyBase.Expand()
        End Sub

    End Class

End Namespace
