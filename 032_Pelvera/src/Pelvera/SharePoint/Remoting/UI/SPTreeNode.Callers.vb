' The short forms in which SPTreeView creates its nodes.
Namespace Pelvera.SharePoint.Remoting.UI

    Partial Public Class SPTreeNode

        Friend Sub New(ByVal treeNodeType As SPTreeNodeType, ByVal nodeText As String)
            Me.New(treeNodeType, nodeText, Guid.Empty, String.Empty)
        End Sub

        Friend Sub New(ByVal treeNodeType As SPTreeNodeType, ByVal nodeText As String, ByVal nodeUrl As String)
            Me.New(treeNodeType, nodeText, Guid.Empty, nodeUrl)
        End Sub

    End Class

End Namespace
