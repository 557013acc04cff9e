Imports System.Threading.Tasks
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Xunit

''' <summary>
''' The document metadata that a FrontPage RPC reply lists as alternating name and value lines,
''' as the version listing reads it.
''' </summary>
Public Class RpcMetadataTests

    <Fact>
    Public Sub MetadataTable_StopsAtANameWithoutValue()
        Dim reply As String = "<li>meta_info=" & vbCrLf & "<ul>" & vbCrLf & "<li>vti_title" & vbCrLf & "<li>SW|Report" &
            vbCrLf & "<li>vti_author" & vbCrLf & "</ul>"
        Dim table As New Hashtable()

        Dim parse As Task = Task.Run(Sub() RpcRequestManager.GetMetadataTable(reply, table))

        Assert.True(parse.Wait(TimeSpan.FromSeconds(10)))
        Assert.Equal("Report", table("vti_title"))
    End Sub

End Class
