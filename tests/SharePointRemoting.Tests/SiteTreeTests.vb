Imports System.Net
Imports Microsoft.SharePoint.Client.StandIn
Imports Microsoft.SharePoint.Client
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.SharePoint.Remoting.UI
Imports Xunit

''' <summary>
''' Job 2 on a SharePoint 2010 site (CSOM path): the tree of SPBrowserDialog loads the site, and
''' expanding its nodes shows the sub-site, the lists, and the folders of a library.
''' </summary>
Public Class SiteTreeTests
    Implements IClassFixture(Of CsomSite)

    Private ReadOnly _site As CsomSite

    Public Sub New(ByVal site As CsomSite)
        _site = site
    End Sub

    <Fact>
    Public Sub TreeView_ShowsSubSitesListsAndLibraryFolders()
        SiteStore.EnsureWeb(_site.SiteUrl & "/projects", "Projects", CsomSite.Domain & "\" & CsomSite.Login)
        Using context As New ClientContext(_site.SiteUrl)
            context.Credentials = New NetworkCredential(CsomSite.Login, CsomSite.Password, CsomSite.Domain)
            context.Web.Lists.GetByTitle(CsomSite.LibraryTitle).RootFolder.Folders.Add("Reports")
            context.ExecuteQuery()
        End Using

        Dim manager As HttpRequestManager = _site.CreateManager()
        manager.Connect(_site.SiteUrl)
        Using form As New System.Windows.Forms.Form(), tree As New SPTreeView()
            form.Controls.Add(tree)
            form.Show()
            tree.RequestManager = manager
            tree.RootUrl = _site.SiteUrl
            tree.EnumerationLevel = SPTreeNodeType.Folder
            tree.Load()

            Dim root As SPTreeNode = CType(tree.Nodes(0), SPTreeNode)
            root.Expand()
            Dim children As List(Of String) = root.Nodes.Cast(Of SPTreeNode)().Select(Function(n) n.Text).ToList()
            Assert.Contains("Projects", children)
            Assert.Contains(CsomSite.ListTitle, children)

            Dim library As SPTreeNode = root.Nodes.Cast(Of SPTreeNode)().Single(Function(n) n.Text = CsomSite.LibraryTitle)
            library.Expand()
            Dim folders As List(Of SPTreeNode) = library.Nodes.Cast(Of SPTreeNode)().ToList()
            Assert.Equal({"Reports"}, folders.Select(Function(n) n.Text))
            Assert.Equal(SPTreeNodeType.Folder, folders(0).Type)
        End Using
    End Sub

End Class
