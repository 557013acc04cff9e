' What the metadata options dialog's value pickers read and no file of the first commit holds, written from them:
'  - ProcessNames / ProcessStatusMessages: the business data picker's process names and progress texts (string
'    tables; each member returns its own name, a placeholder).
'  - CustomMetadataValuesDialog: its process names and progress texts (placeholders), and EnumerateFields, which fills
'    the lookup values (item ID → shown value) of a lookup field from the list it looks up, asking the web's list
'    service as 032's SPField does for a lookup value (SPField.ValuesCachingAndUpdate.vb: Lists.GetListItems with the lookup list's GUID).
Imports System.Xml

Namespace Pelvera.Dockit.AllList.UIManagement

    Friend NotInheritable Class ProcessNames
        Friend Const [AddUpdatePostings] As String = NameOf([AddUpdatePostings])
        Friend Const [FilterGroups] As String = NameOf([FilterGroups])
        Friend Const [FilterItems] As String = NameOf([FilterItems])
        Friend Const [GetListFilters] As String = NameOf([GetListFilters])
        Friend Const [GetViewColumns] As String = NameOf([GetViewColumns])
        Friend Const [LoadContent] As String = NameOf([LoadContent])
        Friend Const [SelectValue] As String = NameOf([SelectValue])
    End Class

    Friend NotInheritable Class ProcessStatusMessages
        Friend Const [GetListFilters] As String = NameOf([GetListFilters])
        Friend Const [GetListItems] As String = NameOf([GetListItems])
    End Class

    Partial Friend Class CustomMetadataValuesDialog

        Private Const [ViewMetadataFieldValues] As String = NameOf([ViewMetadataFieldValues])
        Private Const [multiLookup] As String = NameOf([multiLookup])
        Private Const [choice] As String = NameOf([choice])
        Private Const [multiChoice] As String = NameOf([multiChoice])
        Private Const [UserField] As String = NameOf([UserField])
        Private Const [LoadMetadatadetails] As String = NameOf([LoadMetadatadetails])
        Private Const [LoadChoicefields] As String = NameOf([LoadChoicefields])
        Private Const [LoaduserDetails] As String = NameOf([LoaduserDetails])
        Private Const [ApplicationUnhandleErrorMessage] As String = NameOf([ApplicationUnhandleErrorMessage])

        ''' <summary>Reads the looked-up list's items: each item's ID and the value of the field the lookup shows.</summary>
        Private Sub EnumerateFields()
            Dim web As Pelvera.SharePoint.Remoting.SPWeb = _destinationField.ParentList.ParentWeb
            Dim request As New XmlDocument()
            Dim viewFields As XmlElement = request.CreateElement("ViewFields")
            viewFields.InnerXml = "<FieldRef Name='" & _destinationField.LookupShowField & "' />"
            Dim queryOptions As XmlElement = request.CreateElement("QueryOptions")
            queryOptions.InnerXml = "<ViewAttributes Scope=""RecursiveAll"" />"
            Using service As New Pelvera.SharePoint.Remoting.ListManagement.Lists()
                service.Url = String.Concat(web.Url, "/_vti_bin/lists.asmx")
                service.Credentials = web.RequestManager.Credentials
                web.RequestManager.AssociateCredentialConfiguration(service, web.Url)
                Dim result As XmlNode = service.GetListItems(_destinationField.LookupListGuid, Nothing, Nothing, viewFields, "0", queryOptions, Nothing)
                For Each row As XmlNode In result.SelectNodes("//*[local-name()='row']")
                    Dim item As XmlElement = CType(row, XmlElement)
                    If item.HasAttribute("ows_" & _destinationField.LookupShowField) Then
                        _lookUpFieldValues(item.GetAttribute("ows_ID")) = item.GetAttribute("ows_" & _destinationField.LookupShowField)
                    End If
                Next
            End Using
        End Sub

    End Class

End Namespace
