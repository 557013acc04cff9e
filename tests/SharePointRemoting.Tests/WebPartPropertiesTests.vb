Imports System.Xml
Imports Pelvera.SharePoint.Remoting
Imports Xunit

''' <summary>
''' A web part's version 3 properties, pointed at the target list when a page is copied
''' (SPUtility.SetAttributeValueV3webparts, as SPFile.ProcessWebParts calls it).
''' </summary>
Public Class WebPartPropertiesTests

    <Fact>
    Public Sub ListId_AfterAPropertyWithoutName_IsRewritten()
        Dim part As New XmlDocument()
        part.LoadXml("<webPart><data><properties><property type=""string"">Links</property>" &
            "<property name=""ListId"" type=""System.Guid"">{11111111-1111-1111-1111-111111111111}</property></properties></data></webPart>")
        Dim properties As XmlNodeList = part.GetElementsByTagName("properties")

        SPUtility.SetAttributeValueV3webparts(properties, "ListId", "{22222222-2222-2222-2222-222222222222}")

        Assert.Equal("{22222222-2222-2222-2222-222222222222}", properties(0).ChildNodes(1).InnerText)
    End Sub

End Class
