Imports System.IO
Imports System.Net
Imports System.Xml
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Xunit

' The store root, the error log and the request managers' shared state are process-wide.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The SharePoint jobs of the program's remote object model (032) against the stand-in server, which
''' reports a SharePoint 2003-family version so that every call takes the SOAP/RPC path: sign-in and
''' connect, the site tree, fields/views/items/versions, upload and download, metadata update, people
''' picker and list permissions, search.
''' </summary>
Public Class SharePointJobsTests
    Implements IClassFixture(Of StandInSite)

    Private ReadOnly _site As StandInSite

    Public Sub New(ByVal site As StandInSite)
        _site = site
    End Sub

    Private Function Proxy(Of T As {Web.Services.Protocols.SoapHttpClientProtocol, New})(ByVal manager As HttpRequestManager, ByVal service As String) As T
        Dim client As New T()
        client.Url = _site.SiteUrl & "/_vti_bin/" & service
        client.Credentials = manager.Credentials
        manager.AssociateCredentialConfiguration(client, _site.SiteUrl)
        Return client
    End Function

    Private Shared Function Element(ByVal xml As String) As XmlElement
        Dim doc As New XmlDocument()
        doc.LoadXml(xml)
        Return doc.DocumentElement
    End Function

    Private Shared Function Rows(ByVal listItems As XmlNode) As List(Of XmlElement)
        Return listItems.SelectNodes("//*[local-name()='row']").Cast(Of XmlElement)().ToList()
    End Function

#Region " Job 1: sign in and connect "

    <Fact>
    Public Sub Connect_WithWindowsAccount_ReturnsTheSite()
        Dim web As SPWeb = _site.Windows().Connect(_site.SiteUrl)
        Assert.Equal("Test Site", web.Title)
    End Sub

    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub Connect_WithWrongPassword_IsRefused(ByVal forms As Boolean)
        Dim manager As HttpRequestManager = If(forms, _site.Forms("wrong"), _site.Windows("wrong"))
        Assert.ThrowsAny(Of Exception)(Function() manager.Connect(_site.SiteUrl))
    End Sub

    <Fact>
    Public Sub Connect_WithFormsAccount_SignsInAndReturnsTheSite()
        Dim web As SPWeb = _site.Forms().Connect(_site.SiteUrl)
        Assert.Equal("Test Site", web.Title)
    End Sub

#End Region

#Region " Job 2: site tree "

    <Fact>
    Public Sub SiteTree_ShowsSubSitesAndLists()
        Dim web As SPWeb = _site.Windows().Connect(_site.SiteUrl)
        Dim subSite As SPWeb = web.Webs.Cast(Of SPWeb)().Single()
        Assert.Equal(_site.SiteUrl & "/projects", subSite.Url)
        Assert.Empty(subSite.Lists.Cast(Of SPList)())
        Dim titles As List(Of String) = web.Lists.Cast(Of SPList)().Select(Function(l) l.Title).ToList()
        Assert.Equal({"Shared Documents", "Tasks"}, titles.OrderBy(Function(t) t))
    End Sub

    <Fact>
    Public Sub Library_FindsAFileByItsUrl_AndGivesItsAbsoluteUrl()
        Dim web As SPWeb = _site.Windows().Connect(_site.SiteUrl)
        Dim summary As SPFile = web.Lists("Shared Documents").GetFile(_site.SiteUrl & "/Shared Documents/Reports/summary.txt")
        Assert.Equal(_site.SiteUrl & "/Shared Documents/Reports/summary.txt", summary.AbsoluteUrl)
    End Sub

#End Region

#Region " Job 3: fields, views, items and versions "

    <Fact>
    Public Sub List_ReadsFieldsViewsItemsAndVersions()
        Dim manager As HttpRequestManager = _site.Windows()
        Dim web As SPWeb = manager.Connect(_site.SiteUrl)
        Dim tasks As SPList = web.Lists("Tasks")
        Assert.NotNull(tasks.Fields("Status"))
        Assert.Contains(tasks.Views.Cast(Of SPView)(), Function(v) v.Title = "All Items")

        Dim lists As ListManagement.Lists = Proxy(Of ListManagement.Lists)(manager, "lists.asmx")
        Dim row As XmlElement = Rows(lists.GetListItems("Tasks", "", Nothing, Element("<ViewFields><FieldRef Name='Title' /><FieldRef Name='Status' /></ViewFields>"), "10", Nothing, "")).Single()
        Assert.Equal("Prepare budget", row.GetAttribute("ows_Title"))
        Assert.Equal("Completed", row.GetAttribute("ows_Status"))
        Dim statuses As List(Of String) = lists.GetVersionCollection(tasks.ID.ToString(), "1", "Status").ChildNodes.Cast(Of XmlElement)().Select(Function(v) v.GetAttribute("Status")).ToList()
        Assert.Equal({"Completed", "Not Started"}, statuses)
        Dim itemVersions As New VersionsRequest(web.Url, tasks.ID, 1, "Lists/Tasks/1_.000")
        manager.SendRequest(RequestType.CollectListItemVersions, itemVersions, False, "")
        Assert.Equal({"@2.0", "1.0"}, itemVersions.Results.Cast(Of VersionRequestResult)().Select(Function(r) r.VersionNode.GetAttribute("version")))

        Dim docs As SPList = web.Lists("Shared Documents")
        Dim fileVersions As New VersionsRequest(web.Url, docs.ID, 1, "Shared Documents/Reports/summary.txt")
        manager.SendRequest(RequestType.CollectFileVersions, fileVersions, False, "")
        Assert.Equal(2, fileVersions.Results.Count)
    End Sub

#End Region

#Region " Job 4: upload with metadata, download "

    <Fact>
    Public Sub File_UploadedWithMetadata_DownloadsBackWithItsValues()
        Dim manager As HttpRequestManager = _site.Windows()
        Dim web As SPWeb = manager.Connect(_site.SiteUrl)
        Dim metadata As New Collections.Specialized.NameValueCollection()
        metadata.Add("Category", "SW|Uploaded")
        Dim version As String = Nothing, size As String = Nothing
        Using content As New MemoryStream(Text.Encoding.UTF8.GetBytes("uploaded content"))
            Assert.True(manager.Rpc.UploadDocument(web.Url, "Shared Documents/Reports/upload.txt", content, "first upload", metadata, version, size, True))
        End Using
        Assert.Equal("16", size)

        Using reader As New StreamReader(manager.DownloadDocument(web.Url, _site.SiteUrl & "/Shared Documents/Reports/upload.txt"))
            Assert.Equal("uploaded content", reader.ReadToEnd())
        End Using
        Dim stored As Hashtable = manager.Rpc.GetMetadataForVersions(web.Url, "Shared Documents/Reports/upload.txt").First()
        Assert.Equal("Uploaded", CStr(stored("Category")))
    End Sub

    <Fact>
    Public Sub File_UploadOutsideALibrary_IsRefused()
        Dim manager As HttpRequestManager = _site.Windows()
        Dim web As SPWeb = manager.Connect(_site.SiteUrl)
        Dim version As String = Nothing, size As String = Nothing
        Using content As New MemoryStream(Text.Encoding.UTF8.GetBytes("stray"))
            manager.Rpc.UploadDocument(web.Url, "Reports/stray.txt", content, "", New Collections.Specialized.NameValueCollection(), version, size, True)
        End Using
        ' The server answered with an RPC error: no size came back and nothing was stored.
        Assert.Null(size)
        Assert.False(File.Exists(Path.Combine(_site.Root, "127.0.0.1", "sites", "test", "Reports", "stray.txt")))
    End Sub

#End Region

#Region " Job 5: update metadata "

    <Fact>
    Public Sub Item_MetadataUpdate_IsReadBack()
        Dim manager As HttpRequestManager = _site.Windows()
        manager.Connect(_site.SiteUrl)
        Dim lists As ListManagement.Lists = Proxy(Of ListManagement.Lists)(manager, "lists.asmx")
        Dim result As XmlNode = lists.UpdateListItems("Tasks", Element("<Batch OnError='Continue'><Method ID='1' Cmd='Update'><Field Name='ID'>1</Field><Field Name='Status'>In Progress</Field></Method><Method ID='2' Cmd='Update'><Field Name='ID'>99</Field><Field Name='Status'>Lost</Field></Method></Batch>"))
        Dim codes As List(Of String) = result.SelectNodes("//*[local-name()='ErrorCode']").Cast(Of XmlNode)().Select(Function(n) n.InnerText).ToList()
        Assert.Equal({"0x00000000", "0x81020016"}, codes)

        Dim row As XmlElement = Rows(lists.GetListItems("Tasks", "", Nothing, Element("<ViewFields><FieldRef Name='Title' /><FieldRef Name='Status' /></ViewFields>"), "10", Nothing, "")).Single()
        Assert.Equal("In Progress", row.GetAttribute("ows_Status"))
    End Sub

#End Region

#Region " Job 6: people picker and permissions "

    <Fact>
    Public Sub PeoplePicker_FindsUsersAndGroups_AndListPermissionsNameThem()
        Dim manager As HttpRequestManager = _site.Windows()
        Dim web As SPWeb = manager.Connect(_site.SiteUrl)
        Dim people As New PrincipalQuery(_site.SiteUrl, "Carol", PeopleManagement.SPPrincipalType.All)
        manager.SendRequest(RequestType.CollectPrincipal, people, False, "")
        Assert.Equal({"TEST\carol"}, people.Found.Select(Function(p) p.AccountName))

        Dim groups As New PrincipalQuery(_site.SiteUrl, "Project", PeopleManagement.SPPrincipalType.SharePointGroup)
        manager.SendRequest(RequestType.CollectPrincipal, groups, False, "")
        Assert.Equal({"Project Members"}, groups.Found.Select(Function(p) p.AccountName))

        Dim names As List(Of String) = web.Lists("Tasks").RoleDefinitions.Cast(Of SPRoleDefinition)().Select(Function(r) r.Name).ToList()
        Assert.Equal({"Project Members", "TEST\alice"}, names.OrderBy(Function(n) n))
    End Sub

    ''' <summary>The people picker's query: keeps what the people service finds for the text.</summary>
    Private NotInheritable Class PrincipalQuery
        Implements IPrincipalCollectRequest

        Private ReadOnly _url As String
        Private ReadOnly _text As String
        Private ReadOnly _type As PeopleManagement.SPPrincipalType
        Public ReadOnly Found As New List(Of PeopleManagement.PrincipalInfo)

        Public Sub New(ByVal url As String, ByVal text As String, ByVal type As PeopleManagement.SPPrincipalType)
            _url = url
            _text = text
            _type = type
        End Sub

        Public Sub OnCollect(ByVal result As RequestResult) Implements ICollectRequest.OnCollect
            Found.Add(CType(result, PrincipalRequestResult).PrincipalInfo)
        End Sub

        Public ReadOnly Property Url As String Implements IPrincipalCollectRequest.Url
            Get
                Return _url
            End Get
        End Property

        Public ReadOnly Property MaxSearchResult As Integer Implements IPrincipalCollectRequest.MaxSearchResult
            Get
                Return 50
            End Get
        End Property

        Public ReadOnly Property PrincipalType As PeopleManagement.SPPrincipalType Implements IPrincipalCollectRequest.PrincipalType
            Get
                Return _type
            End Get
        End Property

        Public ReadOnly Property SearchText As String Implements IPrincipalCollectRequest.SearchText
            Get
                Return _text
            End Get
        End Property
    End Class

#End Region

#Region " Job 7: search "

    <Fact>
    Public Sub Search_FindsTheStoredItemsThatMatch()
        Dim manager As HttpRequestManager = _site.Windows()
        Dim web As SPWeb = manager.Connect(_site.SiteUrl)
        Assert.True(web.AssociatedSearchService.IsServiceAccessible)
        Dim query As New Search.KeywordQuery(web, web.AssociatedSearchService) With {.QueryString = "budget"}
        Dim search As New SearchRequest(web.Url, query)
        manager.SendRequest(RequestType.CollectSearchResult, search, False, "")
        Assert.Equal({"Prepare budget"}, search.Found.Select(Function(r) r.Title))
    End Sub

    <Fact>
    Public Sub Search_WithALessThanComparison_FindsTheStoredItemsThatMatch()
        Dim manager As HttpRequestManager = _site.Windows()
        Dim web As SPWeb = manager.Connect(_site.SiteUrl)
        Dim query As New Search.FullTextSqlQuery(web, web.AssociatedSearchService) With {.QueryString = "Title LIKE '%budget%' AND Size < 100000000"}
        Dim search As New SearchRequest(web.Url, query)
        manager.SendRequest(RequestType.CollectSearchResult, search, False, "")
        Assert.Equal({"Prepare budget"}, search.Found.Select(Function(r) r.Title))
    End Sub

    <Fact>
    Public Sub Search_WithoutAQuery_EndsWithNothingFound()
        Dim manager As HttpRequestManager = _site.Windows()
        Dim web As SPWeb = manager.Connect(_site.SiteUrl)
        Dim search As New SearchRequest(web.Url, Nothing)
        Dim run As Threading.Tasks.Task = Threading.Tasks.Task.Run(Sub() manager.SendRequest(RequestType.CollectSearchResult, search, False, ""))
        Assert.True(run.Wait(TimeSpan.FromMinutes(1)))
        Assert.Empty(search.Found)
    End Sub

    ''' <summary>The advanced search's request: keeps what the search service finds.</summary>
    Private NotInheritable Class SearchRequest
        Implements Search.ISearchCollectRequest

        Private ReadOnly _url As String
        Private ReadOnly _query As Search.Query
        Public ReadOnly Found As New List(Of Search.SearchRequestResult)

        Public Sub New(ByVal url As String, ByVal query As Search.Query)
            _url = url
            _query = query
        End Sub

        Public Sub OnCollect(ByVal result As RequestResult) Implements ICollectRequest.OnCollect
            Found.Add(CType(result, Search.SearchRequestResult))
        End Sub

        Public ReadOnly Property Url As String Implements IRequest.Url
            Get
                Return _url
            End Get
        End Property

        Public ReadOnly Property SearchQuery As Search.Query Implements Search.ISearchCollectRequest.SearchQuery
            Get
                Return _query
            End Get
        End Property

        Public ReadOnly Property SearchServiceType As Search.SearchServiceType Implements Search.ISearchCollectRequest.SearchServiceType
            Get
                Return Search.SearchServiceType.EnterpriseSearch
            End Get
        End Property
    End Class

#End Region

End Class
