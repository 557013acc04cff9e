' What the other version's library browser (ActivityExport/LibraryBrowserForm) calls and no file holds, joined as its
' built twin, 022's library-list dialog SharePointLibraryLists, does the same work on 032's remote model:
' - the connection SharePointClientHost.SharePointConnection2 (032's HttpRequestManager): OpenSite = Connect;
' - the site (coreRemoteSite, 032's SPWeb): GetWebSiteURL = the web's URL (the twin's GetSharePointListUrl),
'   GetObjectsFromSite = GetRemoteObject (the web reports a list as RemoteObjectType.List, which the form reads as
'   SPList), GetLists (= Lists, 032 Added/SPWeb.UrlAndLists.vb); its libraries (032's SPList): GetTitle, GetUrl (the list's absolute URL, which
'   GetObjectsFromSite opens), IsHidden, GetFields; their columns (032's SPField): IsVisible = not Hidden,
'   IsReadOnly = ReadOnlyField, TypeAsString and TypeDisplayName = the field's type (the twin's SchemaFieldType);
' - the form's fields: operationalRequestDispatcher (the task's content source it is opened for), coreRemoteSite,
'   siteConnection, selectedLibrary;
' - ProfileHelper.GetCredentials = a stored profile's network credential, CredentialLookup.SplitUserName =
'   DOMAIN\account split (SplitUserAndDomain).
Imports System.Runtime.CompilerServices
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.RequestManagement

Namespace ActivityExport

    Partial Public Class LibraryBrowserForm
        Private operationalRequestDispatcher As ImportModel.ContentSource
        Private coreRemoteSite As SPWeb
        Private siteConnection As SharePointClientHost.SharePointConnection2
        Private selectedLibrary As SPList
    End Class

    Friend Module LibraryBrowserRemoteModel

        <Extension()>
        Public Function GetWebSiteURL(ByVal web As SPWeb) As String
            Return web.Url
        End Function

        <Extension()>
        Public Function GetObjectsFromSite(ByVal web As SPWeb, ByVal url As String, ByRef type As RemoteObjectType) As Object
            Dim remoteObject As Object = web.GetRemoteObject(url, type)
            If type = RemoteObjectType.List Then type = RemoteObjectType.SPList
            Return remoteObject
        End Function

        <Extension()>
        Public Function GetTitle(ByVal list As SPList) As String
            Return list.Title
        End Function

        <Extension()>
        Public Function GetUrl(ByVal list As SPList) As String
            Return list.AbsoluteUrl
        End Function

        <Extension()>
        Public Function GetFields(ByVal list As SPList) As SPFieldCollection
            Return list.Fields
        End Function

        <Extension()>
        Public Function IsVisible(ByVal field As SPField) As Boolean
            Return Not field.Hidden
        End Function

        <Extension()>
        Public Function IsReadOnly(ByVal field As SPField) As Boolean
            Return field.ReadOnlyField
        End Function

        <Extension()>
        Public Function TypeAsString(ByVal field As SPField) As String
            Return field.Type
        End Function

        <Extension()>
        Public Function TypeDisplayName(ByVal field As SPField) As String
            Return field.Type
        End Function

    End Module

End Namespace

Namespace SharePointClientHost

    Partial Public Class SharePointConnection2
        ''' <summary>The site's web (Nothing when the site can't be reached), the file URL back by reference.</summary>
        Public Function OpenSite(ByVal url As String, ByRef fileUrl As String, ByVal updater As Pelvera.Windows.Application.UI.ProcessStatusUpdater) As SPWeb
            Return Connect(url, fileUrl, updater)
        End Function
    End Class

End Namespace

Namespace AppEnvironmentHost

    Partial Public Class ProfileHelper
        Public Shared Function GetCredentials(ByVal profileName As String) As System.Net.ICredentials
            Return GetNetworkCredential(profileName)
        End Function
    End Class

    Partial Public NotInheritable Class CredentialLookup
        Public Shared Sub SplitUserName(ByVal profileName As String, ByRef accountName As String, ByRef domain As String)
            SplitUserAndDomain(profileName, accountName, domain)
        End Sub
    End Class

End Namespace
