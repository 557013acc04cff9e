Namespace Pelvera.SharePoint.Remoting.UI
    ''' <summary>The node's address under the name 015's items editor opens it by (ItemImportForm, Path).</summary>
    Partial Public Class SPTreeNode

        Public ReadOnly Property Path As String
            Get
                Return AbsoluteUrl
            End Get
        End Property

    End Class
End Namespace
