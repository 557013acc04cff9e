Namespace App.Lists
    Partial Class SharePointTreeView
        Inherits System.Windows.Forms.TreeView

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub

        Private components As System.ComponentModel.IContainer

        <System.Diagnostics.DebuggerStepThrough()>
        Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container()
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SharePointTreeView))
            Me.NodeImages = New System.Windows.Forms.ImageList(Me.components)
            Me.HoverToolTip = New System.Windows.Forms.ToolTip(Me.components)
            Me.SuspendLayout()
            '
            'NodeImages
            '
            Me.NodeImages.ImageStream = CType(resources.GetObject("SPTreeViewImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
            Me.NodeImages.TransparentColor = System.Drawing.Color.Transparent
            Me.NodeImages.Images.SetKeyName(0, "")
            Me.NodeImages.Images.SetKeyName(1, "")
            Me.NodeImages.Images.SetKeyName(2, "")
            Me.NodeImages.Images.SetKeyName(3, "")
            Me.NodeImages.Images.SetKeyName(4, "")
            Me.NodeImages.Images.SetKeyName(5, "")
            Me.NodeImages.Images.SetKeyName(6, "")
            Me.NodeImages.Images.SetKeyName(7, "")
            Me.NodeImages.Images.SetKeyName(8, "")
            Me.NodeImages.Images.SetKeyName(9, "")
            Me.NodeImages.Images.SetKeyName(10, "")
            Me.NodeImages.Images.SetKeyName(11, "")
            Me.NodeImages.Images.SetKeyName(12, "")
            Me.NodeImages.Images.SetKeyName(13, "")
            Me.NodeImages.Images.SetKeyName(14, "")
            Me.NodeImages.Images.SetKeyName(15, "")
            Me.NodeImages.Images.SetKeyName(16, "")
            Me.NodeImages.Images.SetKeyName(17, "")
            Me.NodeImages.Images.SetKeyName(18, "")
            Me.NodeImages.Images.SetKeyName(19, "")
            Me.NodeImages.Images.SetKeyName(20, "")
            Me.NodeImages.Images.SetKeyName(21, "")
            Me.NodeImages.Images.SetKeyName(22, "")
            Me.NodeImages.Images.SetKeyName(23, "")
            Me.NodeImages.Images.SetKeyName(24, "yammer")
            Me.NodeImages.Images.SetKeyName(25, "sharefolder")
            Me.NodeImages.Images.SetKeyName(26, "catalogs_masterpage.gif")
            Me.NodeImages.Images.SetKeyName(27, "ProjectSite.gif")
            Me.NodeImages.Images.SetKeyName(28, "DevSite.gif")
            Me.NodeImages.Images.SetKeyName(29, "MedicalCaseHub.gif")
            Me.NodeImages.Images.SetKeyName(30, "ConferenceHub.gif")
            Me.NodeImages.Images.SetKeyName(31, "PolicyCenter.gif")
            Me.NodeImages.Images.SetKeyName(32, "OSRV.gif")
            Me.NodeImages.Images.SetKeyName(33, "SalesSite.gif")
            Me.NodeImages.Images.SetKeyName(34, "BlankCatalog.gif")
            Me.NodeImages.Images.SetKeyName(35, "ppitlchannel.gif")
            Me.NodeImages.Images.SetKeyName(36, "PCDOCS.gif")
            Me.NodeImages.Images.SetKeyName(37, "sitedirectory.gif")
            Me.NodeImages.Images.SetKeyName(38, "ppitlhub.gif")
            Me.NodeImages.Images.SetKeyName(39, "dctextlibrary.gif")
            Me.NodeImages.Images.SetKeyName(40, "wht_tasklist16.gif")
            Me.NodeImages.Images.SetKeyName(41, "iadovs.gif")
            Me.NodeImages.Images.SetKeyName(42, "spsprofiles.gif")
            Me.NodeImages.Images.SetKeyName(43, "racwrkes.gif")
            Me.NodeImages.Images.SetKeyName(44, "dmsitelb.gif")
            Me.NodeImages.Images.SetKeyName(45, "dm_collab.gif")
            Me.NodeImages.Images.SetKeyName(46, "ppitlModernMainColor.png")
            Me.NodeImages.Images.SetKeyName(47, "VSOA_ModernMainColor_IT.ico")
            Me.NodeImages.Images.SetKeyName(48, "groups_ymModernMainColor.png")
            Me.NodeImages.Images.SetKeyName(49, "ppitlModernMainColor.png")
            Me.NodeImages.Images.SetKeyName(50, "groups_ymModernMainColor.png")
            Me.NodeImages.Images.SetKeyName(51, "groups_ymModernMainColor.png")
            Me.NodeImages.Images.SetKeyName(52, "groups_ymModernMainColor.png")
            '
            'HoverToolTip
            '
            Me.HoverToolTip.ShowAlways = True
            '
            'SharePointTreeView
            '
            Me.HideSelection = False
            Me.ImageIndex = 0
            Me.ImageList = Me.NodeImages
            Me.SelectedImageIndex = 0
            Me.ShowLines = False
            Me.Size = New System.Drawing.Size(232, 268)
            Me.Sorted = True
            Me.ResumeLayout(False)

        End Sub

        Friend WithEvents NodeImages As System.Windows.Forms.ImageList
        Friend WithEvents HoverToolTip As System.Windows.Forms.ToolTip
    End Class
End Namespace
