Imports Pelvera.SharePoint.Remoting
Imports SharePointServer
Imports Xunit

''' <summary>
''' A list's form pages on a SharePoint 2007 site: read through the Forms web service (the first commit's Forms
''' proxy, FormsSoapClient). The fixture's store is served a second time as version 12.
''' </summary>
Public Class FormPagesTests
    Implements IClassFixture(Of CsomSite)

    Private ReadOnly _site As CsomSite

    Public Sub New(ByVal site As CsomSite)
        _site = site
    End Sub

    <Fact>
    Public Sub FormPages_OfAListOnA2007Site_AreItsDisplayAndEditForms()
        Dim port As Integer = CsomSite.FreePort()
        Using server As New StandInServer(New ServerOptions With {.Port = port, .Root = _site.Root, .Version = "12.0.0.6421"})
            server.Start()
            Dim web As SPWeb = _site.CreateManager().Connect("http://127.0.0.1:" & port & "/sites/test")

            Assert.Equal(SPVersionFamily.SharePoint2007, web.Version.Family)
            Assert.Equal({"DispForm.aspx", "EditForm.aspx"}, web.Lists(CsomSite.ListTitle).GetFormPages())
        End Using
    End Sub

    <Fact>
    Public Sub FormsProxy_ReportsWhyItCouldNotBuildItsRequest()
        Using client As New FormsSoapProxies.FormsSoapClient()
            client.ServiceUrl = "unknown://127.0.0.1/sites/test/_vti_bin/Forms.asmx"
            Assert.Throws(Of NotSupportedException)(Function() client.GetFormCollection(CsomSite.ListTitle))
        End Using
    End Sub

End Class
