Namespace Pelvera.SharePoint.Remoting.UI
    ''' <summary>
    ''' Represents object for displaying ListViewItem
    ''' </summary>
    Public Class SPListViewItem
        Inherits ListViewItem
        ''' <summary>
        ''' Tag keeps the node, and OpenItem depends on it being an SPTreeNode. Only the image index
        ''' is copied, so it refers to the list's own image list.
        ''' </summary>
        Public Sub New(ByVal node As SPTreeNode)
            MyBase.New(node.Text)
            ImageIndex = node.ImageIndex
            Tag = node
        End Sub
    End Class
End Namespace
