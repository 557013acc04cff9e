' 027's file browser (Dialogs.FileBrowserForm) casts the nodes of its destination tree (032's SPTreeView) to the other
' version's hashed node type RemoteTreeNode and reads them as ImportForm reads its DestinationTreeNode (its kind, its
' address): SPTreeNode is that node type too.
Namespace __n4048d5bc801d08858d6bc65e

    Public Interface RemoteTreeNode
        Inherits DestinationTreeNode
    End Interface

End Namespace

Namespace Pelvera.SharePoint.Remoting.UI

    Partial Public Class SPTreeNode
        Implements __n4048d5bc801d08858d6bc65e.RemoteTreeNode
    End Class

End Namespace
