Imports System.Net
Imports System.Reflection
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.UI.Utilities
Imports Xunit

''' <summary>
''' Job of App.Export.ListMetadataOrganizer on a SharePoint 2010 site (CSOM path): a library's metadata export hands one row per
''' document, with the chosen columns, to FetchUrlHandler. ConnectToSite opens its connection behind the request-parity
''' check; the test begins behind it, with the state ConnectToSite leaves for a library address.
''' </summary>
Public Class ListMetadataExportTests
    Implements IClassFixture(Of CsomSite)

    Private ReadOnly _site As CsomSite

    Public Sub New(ByVal site As CsomSite)
        _site = site
    End Sub

    <Fact>
    Public Sub LibraryExport_HandsOneRowPerDocumentWithItsColumns()
        Dim manager As RequestManagement.HttpRequestManager = _site.CreateManager()
        Dim web As SPWeb = manager.Connect(_site.SiteUrl)
        Dim library As SPList = web.Lists(CsomSite.LibraryTitle)
        Dim rows As New List(Of KeyValuePair(Of String, Dictionary(Of SPField, String)))()

        Dim organizer As New App.Export.ListMetadataOrganizer(Nothing)
        organizer.Settings = New App.Export.ExportRunSettings With {
            .Credentials = New NetworkCredential(CsomSite.Login, CsomSite.Password, CsomSite.Domain),
            .ExportFieldCollection = New Dictionary(Of String, String) From {{"FileLeafRef", "Name"}},
            .FieldObjCollection = library.Fields,
            .TraverseOption = TraversalOptions.AllItems,
            .ExportOption = ExportOptions.AbsoluteURL}
        organizer.FetchUrlHandler = Sub(url, values) rows.Add(New KeyValuePair(Of String, Dictionary(Of SPField, String))(url, values))
        SetField(organizer, "httpReqMgr", manager)
        SetField(organizer, "ClientWeb", web)
        SetField(organizer, "sorce", library)
        SetField(organizer, "SourceFolder", library.Root)

        organizer.GenerateList(library.OriginalServerRelativeUrl)

        Dim row As KeyValuePair(Of String, Dictionary(Of SPField, String)) = Assert.Single(rows)
        Assert.EndsWith("/readme.txt", row.Key)
        Assert.Equal("readme.txt", row.Value.Single().Value)
    End Sub

    Private Shared Sub SetField(ByVal target As Object, ByVal name As String, ByVal value As Object)
        target.GetType().GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(target, value)
    End Sub

End Class
