' What the other version's value picker (BdcRecordLookup/FieldValuesDialog, the twin of the built
' Pelvera/Dockit/AllList/UIManagement/CustomMetadataValuesDialog) calls on its field and no file of the first commit holds,
' written from its calls. Its field (FieldMapping) is 032's SPField (the project's alias):
' - CurrentProcessName: the picker's process by the field's type (a lookup field's values, a user field's users, else
'   the choices); CurrentListCollection: the choices (Values);
' - ParentWizard / ActiveConnection: the field's web (FieldSource): its users and groups table (SiteUserGroup, whose
'   column 1 is the name), its connection (RequestManager) and its URL for the log (ConnectionProperty);
' - LookupValuesRequest: the looked-up list's items (ID → the value the lookup shows), read through the web's list
'   service (Lists.GetListItems with the lookup list's GUID, as 032's SPField reads a lookup value); the connection's
'   ProcessRequest runs it for GetLookupValuesRequest.
Imports System.Runtime.CompilerServices
Imports System.Xml
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.RequestManagement

Namespace BdcRecordLookup

    Friend Module FieldMappingMembers

        <Extension()>
        Public Function CurrentProcessName(ByVal field As SPField) As String
            ' Lookup and LookupMulti, User and UserMulti.
            If field.TypeAsString.StartsWith(My.Resources.Lookup) Then
                Return My.Resources.GetLookupFieldValues
            ElseIf field.TypeAsString.StartsWith(My.Resources.User) Then
                Return My.Resources.GetAuthorsCaption
            End If
            Return My.Resources.GetChoiceFieldValues
        End Function

        <Extension()>
        Public Function CurrentListCollection(ByVal field As SPField) As System.Collections.Specialized.StringCollection
            Return field.Values
        End Function

        <Extension()>
        Public Function ParentWizard(ByVal field As SPField) As FieldSource
            Return New FieldSource(field.ParentList.ParentWeb)
        End Function

        ''' <summary>Runs a lookup values request on the connection.</summary>
        <Extension()>
        Public Sub ProcessRequest(ByVal requestManager As HttpRequestManager, ByVal requestType As RequestType, ByVal request As LookupValuesRequest, ByVal usingResumedRequest As Boolean, ByVal localCachingPath As String)
            If requestType = RequestType.GetLookupValuesRequest Then
                request.Collect(requestManager)
            End If
        End Sub

    End Module

    ''' <summary>The web a field was read from, as the value picker reaches it.</summary>
    Friend Class FieldSource

        Private ReadOnly _web As SPWeb

        Public Sub New(ByVal web As SPWeb)
            _web = web
        End Sub

        Public Function ActiveConnection() As FieldSource
            Return Me
        End Function

        ''' <summary>The web's users and groups (ID, Name, ...).</summary>
        Public Function GetCurrentLookupDataTable() As DataTable
            Return _web.SiteUserGroup
        End Function

        Public ReadOnly Property RequestManager As HttpRequestManager
            Get
                Return _web.RequestManager
            End Get
        End Property

        Public Function ConnectionProperty() As String
            Return _web.Url
        End Function

    End Class

    ''' <summary>The values of a lookup field: the looked-up list's item IDs and the values the field shows.</summary>
    Friend Class LookupValuesRequest

        Private ReadOnly _field As SPField
        Private ReadOnly _lookupValues As New Dictionary(Of String, String)

        ''' <param name="fieldName">The picker's second argument (1); nothing reads it.</param>
        Public Sub New(ByVal field As SPField, ByVal fieldName As Double)
            _field = field
        End Sub

        Public ReadOnly Property LookupValues As Dictionary(Of String, String)
            Get
                Return _lookupValues
            End Get
        End Property

        Friend Sub Collect(ByVal requestManager As HttpRequestManager)
            Dim web As SPWeb = _field.ParentList.ParentWeb
            Dim request As New XmlDocument()
            Dim viewFields As XmlElement = request.CreateElement("ViewFields")
            viewFields.InnerXml = "<FieldRef Name='" & _field.LookupShowField & "' />"
            Dim queryOptions As XmlElement = request.CreateElement("QueryOptions")
            queryOptions.InnerXml = "<ViewAttributes Scope=""RecursiveAll"" />"
            Using service As New Pelvera.SharePoint.Remoting.ListManagement.Lists()
                service.Url = String.Concat(web.Url, "/_vti_bin/lists.asmx")
                service.Credentials = requestManager.Credentials
                requestManager.AssociateCredentialConfiguration(service, web.Url)
                Dim result As XmlNode = service.GetListItems(_field.LookupListGuid, Nothing, Nothing, viewFields, "0", queryOptions, Nothing)
                For Each row As XmlElement In result.SelectNodes("//*[local-name()='row']")
                    If row.HasAttribute("ows_" & _field.LookupShowField) Then
                        _lookupValues(row.GetAttribute("ows_ID")) = row.GetAttribute("ows_" & _field.LookupShowField)
                    End If
                Next
            End Using
        End Sub

    End Class

End Namespace
