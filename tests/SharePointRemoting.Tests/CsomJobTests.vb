Imports System.IO
Imports System.Net
Imports Microsoft.SharePoint.Client
Imports Pelvera.SharePoint.Remoting
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Job 3 of the remote object model on a SharePoint 2010 site (CSOM path): connect and read lists
''' and items, upload a file to a library and read it back, update an item's field and read the
''' value back.
''' </summary>
Public Class CsomJobTests
    Implements IClassFixture(Of CsomSite)

    Private ReadOnly _site As CsomSite

    Public Sub New(ByVal site As CsomSite)
        _site = site
    End Sub

    <Fact>
    Public Sub Connect_ReadsTheSiteItsListsAndTheirItems()
        Dim web As SPWeb = _site.CreateManager().Connect(_site.SiteUrl)

        Assert.Equal("Test Site", web.Title)
        Dim titles As List(Of String) = web.Lists.Cast(Of SPList)().Select(Function(l) l.Title).ToList()
        Assert.Contains(CsomSite.LibraryTitle, titles)
        Assert.Contains(CsomSite.ListTitle, titles)
        Dim files As List(Of String) = web.Lists(CsomSite.LibraryTitle).Root.Files.Cast(Of SPFile)().Select(Function(f) f.Name).ToList()
        Assert.Contains("readme.txt", files)
        Dim tasks As SPList = web.Lists(CsomSite.ListTitle)
        Dim entries As List(Of SPFile) = tasks.Root.Files.Cast(Of SPFile)().ToList()
        Assert.Contains(entries, Function(e) CStr(e("Title")) = "Prepare budget")
    End Sub

    <Fact>
    Public Sub FolderFiles_OnASiteWithAGroupRoleAssignment_AreReadAndTheGroupResolvesByName()
        Dim web As SPWeb = _site.CreateManager().Connect(_site.SiteUrl)
        Dim files As List(Of String) = web.Lists(CsomSite.LibraryTitle).Root.Files.Cast(Of SPFile)().Select(Function(f) f.Name).ToList()

        Assert.Contains("readme.txt", files)
        Dim readers As SPUserGroup = web.UserGroupCollection(CsomSite.GroupTitle)
        Assert.NotNull(readers)
        Assert.Equal(CsomSite.Domain & "\" & CsomSite.Login, readers.Members.Cast(Of SharePointUser)().Single().LoginName)
    End Sub

    <Fact>
    Public Sub UploadedFile_IsReadBack()
        Dim web As SPWeb = _site.CreateManager().Connect(_site.SiteUrl)
        Dim library As SPList = web.Lists(CsomSite.LibraryTitle)
        Dim url As String = library.OriginalServerRelativeUrl.TrimEnd("/"c) & "/report.txt"
        Dim content As Byte() = Text.Encoding.UTF8.GetBytes("quarterly figures")

        Dim target As SPFile = library.GetFile(url)
        Assert.True(target.SaveBinary(New MemoryStream(content), "first upload"))

        Dim again As SPWeb = _site.CreateManager().Connect(_site.SiteUrl)
        Dim stored As SPFile = again.Lists(CsomSite.LibraryTitle).Root.Files.Cast(Of SPFile)().Single(Function(f) f.Name = "report.txt")
        Using reader As New StreamReader(stored.OpenBinary())
            Assert.Equal("quarterly figures", reader.ReadToEnd())
        End Using
    End Sub

    <Fact>
    Public Sub UpdatedField_IsReadBack()
        Dim web As SPWeb = _site.CreateManager().Connect(_site.SiteUrl)
        Dim tasks As SPList = web.Lists(CsomSite.ListTitle)
        Dim entry As SPFile = tasks.Root.Files.Cast(Of SPFile)().Single(Function(e) CStr(e("Title")) = "Review contract")
        Dim itemId As Integer = CInt(entry("ID"))
        Dim item As SPListItem = tasks.GetFastItem(entry.Name, entry.Url, itemId)
        item.SetMetadataValue("Title", "Approve budget")
        Assert.True(item.UpdateMetadata())

        Dim again As SPWeb = _site.CreateManager().Connect(_site.SiteUrl)
        Dim stored As SPFile = again.Lists(CsomSite.ListTitle).Root.Files.Cast(Of SPFile)().Single(Function(f) CInt(f("ID")) = itemId)
        Assert.Equal("Approve budget", CStr(stored("Title")))
    End Sub

    <Fact>
    Public Sub UpdatedDateField_GivenTextThatIsNoDate_IsNotWritten()
        Dim web As SPWeb = _site.CreateManager().Connect(_site.SiteUrl)
        Dim tasks As SPList = web.Lists(CsomSite.ListTitle)
        Dim entry As SPFile = tasks.Root.Files.Cast(Of SPFile)().Single(Function(e) CStr(e("Title")) = "Prepare budget")
        Dim itemId As Integer = CInt(entry("ID"))
        Dim item As SPListItem = tasks.GetFastItem(entry.Name, entry.Url, itemId)
        item.SetMetadataValue("DueDate", "next week")
        item.SetDateTimeList("DueDate", DateTimeKind.Local)
        Assert.True(item.UpdateMetadata())

        Dim again As SPWeb = _site.CreateManager().Connect(_site.SiteUrl)
        Dim stored As SPFile = again.Lists(CsomSite.ListTitle).Root.Files.Cast(Of SPFile)().Single(Function(f) CInt(f("ID")) = itemId)
        Assert.Null(stored("DueDate"))
    End Sub

    <Fact>
    Public Sub Item_IsFoundByADisplayFormUrlWithFurtherParameters()
        Dim web As SPWeb = _site.CreateManager().Connect(_site.SiteUrl)
        Dim tasks As SPList = web.Lists(CsomSite.ListTitle)
        Dim url As String = tasks.AbsoluteUrl.TrimEnd("/"c) & "/DispForm.aspx?ID=1&Source=" & Uri.EscapeDataString(tasks.AbsoluteUrl)

        Dim item As SPListItem = web.GetItem(url)

        Assert.NotNull(item)
        Assert.Equal(1, item.ID)
    End Sub

    <Fact>
    Public Sub CustomListFolder_ReachedByItsAddress_ListsTheItems()
        Dim web As SPWeb = _site.CreateManager().Connect(_site.SiteUrl)
        Dim tasks As SPList = web.Lists(CsomSite.ListTitle)

        Dim folder As SPFolder = tasks.GetFolder(web.Url & "/Lists/Tasks")

        Assert.Equal("/sites/test/Lists/Tasks", folder.RelativeUrl)
        Assert.Equal(2, folder.Files.Count)
    End Sub

    <Fact>
    Public Sub OverwriteCheckIn_KeepsTheVersionHistory()
        Using context As New ClientContext(_site.SiteUrl)
            context.Credentials = New NetworkCredential(CsomSite.Login, CsomSite.Password, CsomSite.Domain)
            Dim drafts As List = context.Web.Lists.Add(New ListCreationInformation With {.Title = "Drafts", .TemplateType = 101})
            drafts.EnableVersioning = True
            drafts.Update()
            context.ExecuteQuery()
            drafts.RootFolder.Files.Add(New FileCreationInformation With {.Url = "plan.txt", .Content = Text.Encoding.UTF8.GetBytes("first draft"), .Overwrite = True})
            context.ExecuteQuery()
        End Using
        Dim before As Integer = VersionCount("/sites/test/Drafts/plan.txt")
        Dim web As SPWeb = _site.CreateManager().Connect(_site.SiteUrl)
        Dim plan As SPFile = web.Lists("Drafts").Root.Files.Cast(Of SPFile)().Single(Function(f) f.Name = "plan.txt")

        Assert.True(plan.CheckOut())
        Assert.True(plan.OverwriteCheckIn("same version"))

        Assert.Equal(before, VersionCount("/sites/test/Drafts/plan.txt"))
    End Sub

    Private Function VersionCount(ByVal serverRelativeUrl As String) As Integer
        Using context As New ClientContext(_site.SiteUrl)
            context.Credentials = New NetworkCredential(CsomSite.Login, CsomSite.Password, CsomSite.Domain)
            Dim versions As FileVersionCollection = context.Web.GetFileByServerRelativeUrl(serverRelativeUrl).Versions
            context.Load(versions)
            context.ExecuteQuery()
            Return versions.Count
        End Using
    End Function

    <Fact>
    Public Sub ToByteArray_ReturnsExactlyTheStreamsBytes()
        Dim content As Byte() = Enumerable.Range(0, 2500).Select(Function(i) CByte(i Mod 251)).ToArray()

        Assert.Equal(content, SPUtility.ToByteArray(New MemoryStream(content)))
    End Sub

    <Fact>
    Public Sub UpdateSchema_OfAFieldCopiedFromAnotherList_CarriesTheSourceFieldsSettings()
        Dim web As SPWeb = _site.CreateManager().Connect(_site.SiteUrl)
        Dim source As SPField = web.Lists(CsomSite.ListTitle).Fields("Title")
        Dim target As SPField = web.Lists(CsomSite.LibraryTitle).Fields("Title")

        Dim schema As Schema.FieldCreateSchema = target.GetUpdateSchema(source, RequestManagement.RemoteObjectCopyType.Equivalent)

        Assert.NotNull(schema)
        Assert.Equal("Title", schema.Name)
        Assert.Equal(source.DisplayName, schema.DisplayName)
        Assert.Equal(source.Type, schema.Type)
    End Sub

    <Fact>
    Public Sub SubSite_ReadThroughWebs_TakesItsInternalNameFromItsUrl()
        StandIn.SiteStore.EnsureWeb(_site.SiteUrl & "/projects", "Projects", CsomSite.Domain & "\" & CsomSite.Login)
        Dim web As SPWeb = _site.CreateManager().Connect(_site.SiteUrl)

        Dim child As SPWeb = web.Webs.Cast(Of SPWeb)().Single(Function(w) w.Url.EndsWith("/projects"))

        Assert.Equal("projects", child.InternalName)
    End Sub

    <Fact>
    Public Sub FilteredLists_ReadWithAnotherRule_AreTheListsOfThatRule()
        Dim web As SPWeb = _site.CreateManager().Connect(_site.SiteUrl)

        Dim tasks As SPListCollection = web("//sp:List[@Title='" & CsomSite.ListTitle & "']")
        Dim library As SPListCollection = web("//sp:List[@Title='" & CsomSite.LibraryTitle & "']")

        Assert.Equal({CsomSite.ListTitle}, tasks.Cast(Of SPList)().Select(Function(l) l.Title))
        Assert.Equal({CsomSite.LibraryTitle}, library.Cast(Of SPList)().Select(Function(l) l.Title))
    End Sub

End Class
