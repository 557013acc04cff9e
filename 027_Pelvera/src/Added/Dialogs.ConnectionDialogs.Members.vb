' What the other version's connection dialogs (Dialogs/SharePointConnectForm, Dialogs/PermissionsForm,
' Dialogs/FileBrowserForm) call and no file holds, written from their calls:
' - ConnectionTypes.ClientConnection: the site connection (032's HttpRequestManager; its hashed Connect as
'   SharePointClientHost.SharePointConnection2 names it), the connected web (SiteItemInfo: its URL, its connection) and
'   the CSOM context of that web (SiteContext, a Microsoft.SharePoint.Client.ClientContext with the connection's
'   credentials);
' - SiteContentReader: a site's content as name -> kind (0 folder, 1 file, 2 list, 3 other list item), and its libraries' folders
'   and files (0 folder, 1 file), read through the site's CSOM context;
' - AclReader (Partial, ApplicationHost.vb): the CSOM context of a site for a credential, a site's permissions as
'   principal -> level (0 user given rights directly, 1 read, 2 contribute/edit, 3 design/full control) and its
'   principals (0 user, 1 group);
' - ReportData.ReportTableReader: a list of a site read into a table (one column per field);
' - SourceModels.WizardContext(name, address): the permission dialog's target list (the name shown, the list's address
'   <web URL>/<list name>); its items (a task context's items to import, FileBrowserForm's grid) and its task's site;
' - FileBrowserForm's remote tree (DestinationTrees.RemoteTreeView, the destination tree of ImportForm,
'   DestinationTreeControl, over the dialog's connection) and its site (DatabaseConnection – Partial, DatabaseSettingsPage's
'   connection – of a connected web: its libraries, a library by URL), SourceModels.ITaskSettingsForm (the
'   form's marker contract: the form implements no member of it).
Imports System.Net
Imports System.Runtime.CompilerServices
Imports Microsoft.SharePoint.Client
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.RequestManagement

Namespace ConnectionTypes

    ''' <summary>The CSOM context of a site (the stand-in's client library).</summary>
    Public Class SiteContext
        Inherits ClientContext

        Public Sub New(ByVal url As String, ByVal credentials As ICredentials)
            MyBase.New(url)
            Me.Credentials = credentials
        End Sub
    End Class

    Partial Public Class ClientConnection
        Inherits HttpRequestManager

        Private _connectedUrl As String = String.Empty

        Public Sub New(ByVal credentials As ICredentials, ByVal requestParity As String, ByVal provider As StsProvider, ByVal parentWindow As System.Windows.Forms.Form)
            MyBase.New(credentials, requestParity, provider, parentWindow)
        End Sub

        ''' <summary>Connect: the site's web, Nothing when the site can't be reached.</summary>
        Public Function ConnectToWeb(ByVal url As String, Optional ByRef fileUrl As String = "") As SiteItemInfo
            Dim web As SPWeb = Connect(url, fileUrl)
            If web Is Nothing Then Return Nothing
            _connectedUrl = web.Url
            Return New SiteItemInfo(web, Me)
        End Function

        ''' <summary>The CSOM context of the connected web.</summary>
        Public Function GetSiteContext() As SiteContext
            Return New SiteContext(_connectedUrl, Credentials)
        End Function
    End Class

    ''' <summary>A connected web.</summary>
    Public Class SiteItemInfo
        Implements IDisposable

        Private ReadOnly _web As SPWeb
        Private ReadOnly _connection As ClientConnection

        Public Sub New(ByVal web As SPWeb, ByVal connection As ClientConnection)
            _web = web
            _connection = connection
        End Sub

        ''' <summary>The web's URL.</summary>
        Public Function GetObjectUrl() As String
            Return _web.Url
        End Function

        ''' <summary>The connection the web was reached through.</summary>
        Public Function GetConnection() As ClientConnection
            Return _connection
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace

''' <summary>A site's content read through its CSOM context (SharePointConnectForm's summaries).</summary>
Friend NotInheritable Class SiteContentReader
    Private Sub New()
    End Sub

    ''' <summary>The site's visible lists (2) and what they hold: folders (0) and files (1) of libraries, items (3) of
    ''' other lists; the reason comes back in errorDescription when the site can't be read.</summary>
    Public Shared Function ReadSiteContent(ByVal context As ConnectionTypes.SiteContext, ByRef errorDescription As String) As Dictionary(Of String, Integer)
        Dim result As New Dictionary(Of String, Integer)
        Try
            For Each list As List In SiteLists(context)
                result(list.Title) = 2
                For Each item As ListItem In ListItems(context, list)
                    If list.BaseType = BaseType.DocumentLibrary Then
                        result(FileName(item)) = If(item.FileSystemObjectType = FileSystemObjectType.Folder, 0, 1)
                    Else
                        result(ItemTitle(item)) = 3
                    End If
                Next
            Next
        Catch ex As Exception
            errorDescription = ex.Message
        End Try
        Return result
    End Function

    ''' <summary>The folders (0) and files (1) of the site's visible libraries.</summary>
    Public Shared Function ReadLibraryContent(ByVal context As ConnectionTypes.SiteContext, ByRef errorDescription As String) As Dictionary(Of String, Integer)
        Dim result As New Dictionary(Of String, Integer)
        Try
            For Each list As List In SiteLists(context)
                If list.BaseType <> BaseType.DocumentLibrary Then Continue For
                For Each item As ListItem In ListItems(context, list)
                    result(FileName(item)) = If(item.FileSystemObjectType = FileSystemObjectType.Folder, 0, 1)
                Next
            Next
        Catch ex As Exception
            errorDescription = ex.Message
        End Try
        Return result
    End Function

    Private Shared Function SiteLists(ByVal context As ClientContext) As List(Of List)
        Dim lists As ListCollection = context.Web.Lists
        context.Load(lists)
        context.ExecuteQuery()
        Return lists.Where(Function(list) Not list.Hidden).ToList()
    End Function

    Friend Shared Function ListItems(ByVal context As ClientContext, ByVal list As List) As ListItemCollection
        Dim items As ListItemCollection = list.GetItems(CamlQuery.CreateAllItemsQuery())
        context.Load(items)
        context.ExecuteQuery()
        Return items
    End Function

    ''' <summary>A file's or folder's name.</summary>
    Private Shared Function FileName(ByVal item As ListItem) As String
        Return CStr(item("FileLeafRef"))
    End Function

    ''' <summary>A list item's title, else its id.</summary>
    Private Shared Function ItemTitle(ByVal item As ListItem) As String
        Dim title As Object = item("Title")
        Return If(title Is Nothing, item.Id.ToString(), title.ToString())
    End Function
End Class

Namespace ApplicationHost

    Partial Public Class AclReader

        ''' <summary>The CSOM context of a site for a credential.</summary>
        Public Function GetSiteContext(ByVal url As String, ByVal credential As ICredentials) As ConnectionTypes.SiteContext
            Return New ConnectionTypes.SiteContext(url, credential)
        End Function

        ''' <summary>The site's role assignments as principal -> level: 0 a user given rights directly, else the group's
        ''' highest role: 1 read, 2 contribute or edit, 3 design or full control.</summary>
        Public Function ReadRoleAssignments(ByVal context As ConnectionTypes.SiteContext, ByRef errorDescription As String) As Dictionary(Of String, Integer)
            Dim result As New Dictionary(Of String, Integer)
            Try
                Dim assignments As RoleAssignmentCollection = context.Web.RoleAssignments
                context.Load(assignments)
                context.ExecuteQuery()
                For Each assignment As RoleAssignment In assignments
                    Dim member As Principal = assignment.Member
                    If member.PrincipalType = Microsoft.SharePoint.Client.Utilities.PrincipalType.User Then
                        result(member.LoginName) = 0
                        Continue For
                    End If
                    Dim level As Integer = 1
                    For Each role As RoleDefinition In assignment.RoleDefinitionBindings
                        Select Case role.RoleTypeKind
                            Case RoleType.Contributor, RoleType.Editor
                                level = Math.Max(level, 2)
                            Case RoleType.WebDesigner, RoleType.Administrator
                                level = 3
                        End Select
                    Next
                    result(member.Title) = level
                Next
            Catch ex As Exception
                errorDescription = ex.Message
            End Try
            Return result
        End Function

        ''' <summary>The site's users (0) and groups (1).</summary>
        Public Function ReadPrincipals(ByVal context As ConnectionTypes.SiteContext, ByRef errorDescription As String) As Dictionary(Of String, Integer)
            Dim result As New Dictionary(Of String, Integer)
            Try
                Dim users As UserCollection = context.Web.SiteUsers
                Dim groups As GroupCollection = context.Web.SiteGroups
                context.Load(users)
                context.Load(groups)
                context.ExecuteQuery()
                For Each user As User In users
                    result(user.LoginName) = 0
                Next
                For Each group As Group In groups
                    result(group.Title) = 1
                Next
            Catch ex As Exception
                errorDescription = ex.Message
            End Try
            Return result
        End Function

    End Class

End Namespace

Namespace ReportData

    ''' <summary>A list of a site read into a table: one column per field of its items, one row per item.</summary>
    Public Class ReportTableReader
        Private _table As New DataTable()

        ''' <summary>Reads the list; False when it can't be read. withFolders: folder items are rows too.</summary>
        Public Function ReadList(ByVal siteUrl As String, ByVal listName As String, ByVal withFolders As Boolean) As Boolean
            Try
                Using context As New ClientContext(siteUrl)
                    Dim list As List = context.Web.Lists.GetByTitle(listName)
                    Dim table As New DataTable(listName)
                    For Each item As ListItem In SiteContentReader.ListItems(context, list)
                        If Not withFolders AndAlso item.FileSystemObjectType = FileSystemObjectType.Folder Then Continue For
                        Dim row As DataRow = table.NewRow()
                        For Each value As KeyValuePair(Of String, Object) In item.FieldValues
                            If Not table.Columns.Contains(value.Key) Then table.Columns.Add(value.Key)
                            row(value.Key) = If(value.Value Is Nothing, CObj(DBNull.Value), FieldText(value.Value))
                        Next
                        table.Rows.Add(row)
                    Next
                    _table = table
                End Using
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>The rows read.</summary>
        Public Function GetTable() As DataTable
            Return _table
        End Function

        Private Shared Function FieldText(ByVal value As Object) As String
            If TypeOf value Is FieldUrlValue Then Return DirectCast(value, FieldUrlValue).Url
            If TypeOf value Is FieldLookupValue Then Return DirectCast(value, FieldLookupValue).LookupValue
            Return value.ToString()
        End Function
    End Class

End Namespace

Namespace SourceModels

    ''' <summary>FileBrowserForm's contract (the form implements none of its members).</summary>
    Public Interface ITaskSettingsForm
    End Interface

    Partial Public Class WizardContext

        Private ReadOnly _targetName As String = String.Empty
        Private ReadOnly _targetAddress As String = String.Empty

        ''' <summary>The permission dialog's target: the name it is shown by, the list's address
        ''' (&lt;web URL&gt;/&lt;list name&gt;).</summary>
        Public Sub New(ByVal name As String, ByVal address As String)
            _targetName = If(name, String.Empty)
            _targetAddress = If(address, String.Empty)
        End Sub

        ''' <summary>The context's items: the task's items to import (a task's context), the name of a target.</summary>
        Public Function GetImportItems() As ContextItems
            Return New ContextItems(Me)
        End Function

        ''' <summary>The target list's place: its web and its name.</summary>
        Public Function GetLocation() As ContextLocation
            Return New ContextLocation(_targetAddress)
        End Function

        ''' <summary>The task's site.</summary>
        Public Function GetSite() As Pelvera.Dockit.Importing.Model.SiteDetails
            Return Task.Site
        End Function

        Friend ReadOnly Property TargetName As String
            Get
                Return _targetName
            End Get
        End Property
    End Class

    ''' <summary>The items of a wizard context.</summary>
    Public Class ContextItems
        Private ReadOnly _context As WizardContext

        Public Sub New(ByVal context As WizardContext)
            _context = context
        End Sub

        ''' <summary>The target's name (a site's address where the target is a site).</summary>
        Public Function GetTargetName() As String
            Return _context.TargetName
        End Function

        ''' <summary>The task's items to import (source, destination, sort order …).</summary>
        Public Function GetContentTable() As DataTable
            Return _context.Task.ItemsToImport.ContentTable
        End Function

        ''' <summary>Removes an item (its source and destination) from the task's items.</summary>
        Public Sub RemoveItem(ByVal sourcePath As String, ByVal destinationPath As String)
            _context.Task.ItemsToImport.Remove(sourcePath, destinationPath)
        End Sub
    End Class

    ''' <summary>A list's address split into its web's URL and the list's name (a list under /Lists keeps its web).</summary>
    Public Class ContextLocation
        Private ReadOnly _webUrl As String = String.Empty
        Private ReadOnly _listName As String = String.Empty

        Public Sub New(ByVal address As String)
            Dim trimmed As String = address.TrimEnd("/"c)
            Dim slash As Integer = trimmed.LastIndexOf("/"c)
            If slash < 0 Then Return
            _listName = Uri.UnescapeDataString(trimmed.Substring(slash + 1))
            _webUrl = trimmed.Substring(0, slash)
            If _webUrl.EndsWith("/Lists", StringComparison.OrdinalIgnoreCase) Then _webUrl = _webUrl.Substring(0, _webUrl.Length - "/Lists".Length)
        End Sub

        Public Function GetWebUrl() As String
            Return _webUrl
        End Function

        Public Function GetListName() As String
            Return _listName
        End Function
    End Class

End Namespace

Namespace ActivityExport

    Partial Public NotInheritable Class bs
        Private Sub New()
        End Sub

        ''' <summary>The connection's request parity (hidden: a placeholder, its own name).</summary>
        Public Shared Function ble() As String
            Return NameOf(ble)
        End Function
    End Class

End Namespace

Namespace DataConnections

    ''' <summary>The connection as FileBrowserForm holds it (its site): a connected destination web (ImportForm's
    ''' SiteDataResult) with the credentials the form connects its remote tree with.</summary>
    Partial Public Class DatabaseConnection
        Private _web As RemoteSiteModel.SiteDataResult

        ''' <summary>The connection of a connected web.</summary>
        Public Shared Function ForWeb(ByVal web As SPWeb, ByVal credentials As ICredentials) As DatabaseConnection
            Return New DatabaseConnection With {._web = New RemoteSiteModel.SiteDataResult(web), ._credentials = credentials}
        End Function

        ''' <summary>Nothing is held: the web's lists are read again on each call.</summary>
        Public Sub ResetCache()
        End Sub

        ''' <summary>The web's lists.</summary>
        Public Function GetLists() As List(Of SiteList)
            Return _web.GetLists().Select(Function(list) New SiteList(list)).ToList()
        End Function

        ''' <summary>The library that holds a URL of the web, or Nothing.</summary>
        Public Function Ifpm9(ByVal url As String) As LibraryFolder
            Dim library As RemoteSiteModel.LibraryFolder = _web.Ifpm9(url)
            If library Is Nothing Then Return Nothing
            Return New LibraryFolder(library.Library)
        End Function
    End Class

    ''' <summary>A list of the web.</summary>
    Public Class SiteList
        Private ReadOnly _list As RemoteSiteModel.SharedItem

        Public Sub New(ByVal list As RemoteSiteModel.SharedItem)
            _list = list
        End Sub

        ''' <summary>The list's base type (1: document library).</summary>
        Public Function __n44743630dc4ac83e8f128480() As Integer
            Return _list.__n44743630dc4ac83e8f128480()
        End Function

        Public Function IsHidden() As Boolean
            Return _list.IsHidden()
        End Function

        Public Function GetDisplayName() As String
            Return _list.RpBinZ()
        End Function

        ''' <summary>The list as a folder of the tree.</summary>
        Public Function GetRootFolder() As LibraryFolder
            Return New LibraryFolder(_list.RootFolder().Library)
        End Function
    End Class

    ''' <summary>A library (or folder) of the web.</summary>
    Public Class LibraryFolder
        Private ReadOnly _library As Pelvera.Dockit.RemoteList

        Public Sub New(ByVal library As Pelvera.Dockit.RemoteList)
            _library = library
        End Sub

        Public Sub ResetCache()
        End Sub

        ''' <summary>Its sub-folders: the stand-in's web model lists libraries, not their folders.</summary>
        Public Function GetSubFolders() As System.Collections.ObjectModel.ReadOnlyCollection(Of LibraryFolder)
            Return New System.Collections.ObjectModel.ReadOnlyCollection(Of LibraryFolder)(New List(Of LibraryFolder))
        End Function

        Public Function RpBinZ() As String
            Return _library.GetTitle()
        End Function

        ''' <summary>Whether the library stands on the web.</summary>
        Public Function ObjectExists() As Boolean
            Return _library IsNot Nothing AndAlso _library.GetID() <> Guid.Empty
        End Function

        Friend ReadOnly Property Library As Pelvera.Dockit.RemoteList
            Get
                Return _library
            End Get
        End Property
    End Class

End Namespace

Namespace DestinationTrees

    ''' <summary>FileBrowserForm's destination tree: ImportForm's (032's SPTreeView), connected through the form's
    ''' ClientConnection.</summary>
    Public Class RemoteTreeView
        Inherits DestinationTreeControl

        Public Shadows Sub SetConnection(ByVal connection As HttpRequestManager)
            RequestManager = connection
        End Sub

        ''' <summary>The enumeration level by the other version's number (its designer's 256: a library).</summary>
        Public Shadows Sub SetEnumerationLevel(ByVal value As Pelvera.SharePoint.Remoting.UI.SPTreeNodeType)
            EnumerationLevel = RemoteTreeNodeTypes.FromNumber(CInt(value))
        End Sub
    End Class

End Namespace

Namespace WizardViews

    Partial Public Class BackgroundTask
        ''' <summary>The named process starts (FileBrowserForm's name for it).</summary>
        Public Event ProcessStarted(ByVal sender As Object, ByVal e As ProgressEventArgs)

        Private Sub OnBrowserProcessStart(ByVal sender As Object, ByVal e As Pelvera.Windows.Application.UI.ProcessStartEventArgs) Handles MyBase.ProcessStart
            RaiseEvent ProcessStarted(sender, New ProgressEventArgs(e.ProcessName, e.ProcessStartInfo))
        End Sub
    End Class

End Namespace
