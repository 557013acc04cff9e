Namespace Pelvera.SharePoint.Remoting.UI

    Partial Class SPTreeView
        Inherits System.Windows.Forms.TreeView

        Private components As System.ComponentModel.IContainer
        Friend WithEvents SPTreeViewImageList As System.Windows.Forms.ImageList
        Friend WithEvents SPTreeViewToolTip As System.Windows.Forms.ToolTip

        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SPTreeView))
            Me.SPTreeViewImageList = New System.Windows.Forms.ImageList(Me.components)
            Me.SPTreeViewToolTip = New System.Windows.Forms.ToolTip(Me.components)
            Me.SuspendLayout()
            '
            'SPTreeViewImageList
            '
            Me.SPTreeViewImageList.ImageStream = CType(resources.GetObject("SPTreeViewImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
            Me.SPTreeViewImageList.TransparentColor = System.Drawing.Color.Transparent
            Me.SPTreeViewImageList.Images.SetKeyName(0, "")
            Me.SPTreeViewImageList.Images.SetKeyName(1, "")
            Me.SPTreeViewImageList.Images.SetKeyName(2, "")
            Me.SPTreeViewImageList.Images.SetKeyName(3, "")
            Me.SPTreeViewImageList.Images.SetKeyName(4, "")
            Me.SPTreeViewImageList.Images.SetKeyName(5, "")
            Me.SPTreeViewImageList.Images.SetKeyName(6, "")
            Me.SPTreeViewImageList.Images.SetKeyName(7, "")
            Me.SPTreeViewImageList.Images.SetKeyName(8, "")
            Me.SPTreeViewImageList.Images.SetKeyName(9, "")
            Me.SPTreeViewImageList.Images.SetKeyName(10, "")
            Me.SPTreeViewImageList.Images.SetKeyName(11, "")
            Me.SPTreeViewImageList.Images.SetKeyName(12, "")
            Me.SPTreeViewImageList.Images.SetKeyName(13, "")
            Me.SPTreeViewImageList.Images.SetKeyName(14, "")
            Me.SPTreeViewImageList.Images.SetKeyName(15, "")
            Me.SPTreeViewImageList.Images.SetKeyName(16, "")
            Me.SPTreeViewImageList.Images.SetKeyName(17, "")
            Me.SPTreeViewImageList.Images.SetKeyName(18, "")
            Me.SPTreeViewImageList.Images.SetKeyName(19, "")
            Me.SPTreeViewImageList.Images.SetKeyName(20, "")
            Me.SPTreeViewImageList.Images.SetKeyName(21, "")
            Me.SPTreeViewImageList.Images.SetKeyName(22, "")
            Me.SPTreeViewImageList.Images.SetKeyName(23, "")
            Me.SPTreeViewImageList.Images.SetKeyName(24, "tasks.bmp")
            Me.SPTreeViewImageList.Images.SetKeyName(25, "announcements.bmp")
            Me.SPTreeViewImageList.Images.SetKeyName(26, "contacts.bmp")
            Me.SPTreeViewImageList.Images.SetKeyName(27, "events.bmp")
            Me.SPTreeViewImageList.Images.SetKeyName(28, "general discussion.bmp")
            Me.SPTreeViewImageList.Images.SetKeyName(29, "issues.bmp")
            Me.SPTreeViewImageList.Images.SetKeyName(30, "links.bmp")
            Me.SPTreeViewImageList.Images.SetKeyName(31, "surveys.bmp")
            Me.SPTreeViewImageList.Images.SetKeyName(32, "folder_closed_white_16.bmp")
            Me.SPTreeViewImageList.Images.SetKeyName(33, "new_document_white_16.bmp")
            '
            'SPTreeViewToolTip
            '
            Me.SPTreeViewToolTip.ShowAlways = True
            '
            'SPTreeView
            '
            Me.HideSelection = False
            Me.ImageIndex = 0
            Me.ImageList = Me.SPTreeViewImageList
            Me.SelectedImageIndex = 0
            Me.ShowLines = False
            Me.Size = New System.Drawing.Size(232, 268)
            Me.Sorted = True
            Me.ResumeLayout(False)

        End Sub

    End Class

End Namespace
