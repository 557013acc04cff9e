Imports System.Net
Imports System.Windows.Forms
Imports App.Lists
Imports Microsoft.SharePoint.Client
Imports Microsoft.SharePoint.Client.StandIn
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.SharePoint.Remoting.UI
Imports Xunit

''' <summary>
''' The other version's site tree and list view (032 App/Lists): the tree pages through the tenant's OneDrive
''' personal sites below its administration-centre node and opens one to its libraries, and the list view adds only the rows its filter matches.
''' </summary>
Public Class SiteTreePagingTests
    Implements IClassFixture(Of CsomSite)

    Private ReadOnly _site As CsomSite

    Public Sub New(ByVal site As CsomSite)
        _site = site
    End Sub

    <Fact>
    Public Sub SharePointTreeView_PagesThroughPersonalSites()
        Dim host As String = New Uri(_site.SiteUrl).GetLeftPart(UriPartial.Authority)
        For Each name As String In {"ann", "bob", "cid"}
            SiteStore.EnsureWeb(host & "/personal/" & name, "OneDrive " & name, CsomSite.Domain & "\" & name, "SPSPERS#10")
        Next
        Using context As New ClientContext(host & "/personal/ann")
            context.Credentials = New NetworkCredential(CsomSite.Login, CsomSite.Password, CsomSite.Domain)
            context.Web.Lists.Add(New ListCreationInformation With {.Title = "Documents", .TemplateType = 101})
            context.ExecuteQuery()
        End Using
        Dim manager As HttpRequestManager = _site.CreateManager()
        manager.Connect(_site.SiteUrl)
        Using form As New System.Windows.Forms.Form(), tree As New SharePointTreeView()
            form.Controls.Add(tree)
            form.Show()
            tree.RequestManager = manager
            tree.AdminCenterUrl = _site.SiteUrl
            tree.PageSize = 2
            tree.LoadResources()

            Dim admin As FolderTreeNode = CType(tree.Nodes(0), FolderTreeNode)
            Assert.Equal(SPTreeNodeType.OneDriveAdminWeb, admin.NodeKind)
            admin.Expand()
            Dim firstPage As List(Of FolderTreeNode) = admin.Nodes.Cast(Of FolderTreeNode)().ToList()
            Assert.Equal({"OneDrive ann", "OneDrive bob"}, firstPage.Where(Function(n) n.NodeKind = SPTreeNodeType.OneDrivePersonalSites).Select(Function(n) n.Text))
            Assert.Equal(host & "/personal/bob", firstPage.Single(Function(n) n.Text = "OneDrive bob").NodeUrl)
            Assert.Equal(3, tree.TotalUserCount)

            ' Opening a personal site lists its libraries: the user, no administrator of it, is made one for the
            ' collection through the administration centre and no longer is afterwards.
            Dim ann As FolderTreeNode = firstPage.Single(Function(n) n.Text = "OneDrive ann")
            ann.Expand()
            Assert.Contains("Documents", ann.Nodes.Cast(Of FolderTreeNode)().Where(Function(n) n.NodeKind = SPTreeNodeType.Library).Select(Function(n) n.Text))
            Assert.False(manager.IsSiteCollectionAdmin(host & "/personal/ann", ""))

            tree.RefreshNodeChildren(firstPage.Single(Function(n) n.NodeKind = SPTreeNodeType.DownArrow))
            Dim secondPage As List(Of FolderTreeNode) = admin.Nodes.Cast(Of FolderTreeNode)().ToList()
            Assert.Equal({"OneDrive cid"}, secondPage.Where(Function(n) n.NodeKind = SPTreeNodeType.OneDrivePersonalSites).Select(Function(n) n.Text))
            Assert.DoesNotContain(secondPage, Function(n) n.NodeKind = SPTreeNodeType.DownArrow)
            Assert.Equal(0, CInt(secondPage.Single(Function(n) n.NodeKind = SPTreeNodeType.UpArrow).Tag))
        End Using
    End Sub

    <Fact>
    Public Sub FilterListView_AddsOnlyTheRowsItsFilterMatches()
        Using form As New System.Windows.Forms.Form(), list As New FilterListView()
            form.Controls.Add(list)
            form.Show()
            list.FilterMode = 0
            list.FilterText = "BUDGET.xlsx"
            For Each name As String In {"budget.xlsx", "budget-old.xlsx", "notes.txt"}
                list.AddItemWithValues(New FolderTreeNode(SPTreeNodeType.File, name, "http://host/docs/" & name, Nothing), New Object() {name})
            Next
            Assert.Equal({"budget.xlsx"}, list.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text))
        End Using
    End Sub

    <Fact>
    Public Sub FilterListView_MatchesAValueColumnExactly()
        Using form As New System.Windows.Forms.Form(), list As New FilterListView()
            form.Controls.Add(list)
            form.Show()
            list.FilterMode = 1
            list.FilterText = "ANN"
            For Each author As String In {"ann", "anne", "bob"}
                Dim name As String = author & ".docx"
                list.AddItemWithValues(New FolderTreeNode(SPTreeNodeType.File, name, "http://host/docs/" & name, Nothing), New Object() {name, author})
            Next
            Assert.Equal({"ann.docx"}, list.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text))
        End Using
    End Sub

End Class
