Imports Pelvera.SharePoint.Remoting
Imports SharePointServer
Imports Xunit

''' <summary>
''' The site's group table on a SharePoint 2007 site (SOAP path, the UserGroup service): the fixture's
''' store, whose "Readers" group holds a role assignment on the site, served a second time as version 12.
''' </summary>
Public Class SiteGroupTableTests
    Implements IClassFixture(Of CsomSite)

    Private ReadOnly _site As CsomSite

    Public Sub New(ByVal site As CsomSite)
        _site = site
    End Sub

    <Fact>
    Public Sub FolderFiles_OnA2007SiteWithAGroupRoleAssignment_AreReadAndTheGroupResolvesByName()
        Dim port As Integer = CsomSite.FreePort()
        Using server As New StandInServer(New ServerOptions With {.Port = port, .Root = _site.Root, .Version = "12.0.0.6421"})
            server.Start()
            Dim web As SPWeb = _site.CreateManager().Connect("http://127.0.0.1:" & port & "/sites/test")

            Assert.Contains("readme.txt", web.Lists(CsomSite.LibraryTitle).Root.Files.Cast(Of SPFile)().Select(Function(f) f.Name))
            Assert.NotNull(web.AllUserGroups(CsomSite.GroupTitle))
            Dim readers As SPUserGroup = web.UserGroupCollection(CsomSite.GroupTitle)
            Assert.Equal(CsomSite.Domain & "\" & CsomSite.Login, readers.Members.Cast(Of SharePointUser)().Single().LoginName)
        End Using
    End Sub

End Class
