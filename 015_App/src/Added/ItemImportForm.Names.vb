' The names the items editor (ItemImport.ItemImportForm, another version's code) gives to members that stand in the
' built model under other names: 032's tree node, web, version, queries, scopes and request manager, 013's task
' settings and item tables, and 015's status reporter. Each hands on to the member that does that work.
Imports System.Net
Imports System.Runtime.CompilerServices
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.SharePoint.Remoting.UI
Imports Pelvera.SPListX.Exporting.Model

Friend Module ItemImportFormNames

    ' --- 032 SPTreeNode ---
    <Extension()> Public Function NodeType(ByVal node As SPTreeNode) As SPTreeNodeType
        Return node.Type
    End Function

    <Extension()> Public Function ServerRelativeURL(ByVal node As SPTreeNode) As String
        Return node.RelativeUrl
    End Function

    <Extension()> Public Function GetUrl(ByVal node As SPTreeNode) As String
        Return node.AbsoluteUrl
    End Function

    <Extension()> Public Function NodeUrl(ByVal node As SPTreeNode) As String
        Return node.AbsoluteUrl
    End Function

    ' --- 032 SPWeb: the connected site ---
    <Extension()> Public Function GetSiteUrl(ByVal web As SPWeb) As String
        Return web.Url
    End Function

    <Extension()> Public Function WebId(ByVal web As SPWeb) As Guid
        Return web.ID
    End Function

    <Extension()> Public Function SiteUrl(ByVal web As SPWeb) As String
        Return web.Url
    End Function

    <Extension()> Public Function GetSite(ByVal web As SPWeb) As ExportItems.SearchSite
        Return New ExportItems.SearchSite(web)
    End Function

    <Extension()> Public Function SearchSettings(ByVal web As SPWeb) As Search.SearchService
        Return web.AssociatedSearchService
    End Function

    <Extension()> Public Function ServerInfo(ByVal web As SPWeb) As SPVersion
        Return web.Version
    End Function

    <Extension()> Public Function GetServerInfo(ByVal web As SPWeb) As SPVersion
        Return web.Version
    End Function

    ''' <summary>The query of the servers before 2013 (full-text SQL over the web's search service).</summary>
    <Extension()> Public Function CreateSearchQuery(ByVal web As SPWeb, ByVal searchService As Search.SearchService) As Search.Query
        Return web.CreateFullTextSqlQuery(searchService)
    End Function

    ' --- 032 SPVersion ---
    <Extension()> Public Function Mode(ByVal version As SPVersion) As SPVersionFamily
        Return version.Family
    End Function

    <Extension()> Public Function GetVersionFamily(ByVal version As SPVersion) As SPVersionFamily
        Return version.Family
    End Function

    ' --- 032 Search.Query ---
    <Extension()> Public Sub SetStartRow(ByVal query As Search.Query, ByVal startRow As Long)
        query.StartAt = startRow
    End Sub

    <Extension()> Public Function GetStartRow(ByVal query As Search.Query) As Long
        Return query.StartAt
    End Function

    <Extension()> Public Sub SetRowLimit(ByVal query As Search.Query, ByVal rowLimit As Long)
        query.RowLimit = rowLimit
    End Sub

    ''' <summary>The first row of the page (pages of RowLimit rows, the first page is 1).</summary>
    <Extension()> Public Sub SetPageNumber(ByVal query As Search.Query, ByVal pageNumber As Long)
        query.StartAt = Math.Max(pageNumber - 1, 0) * query.RowLimit + 1
    End Sub

    <Extension()> Public Sub SetResultType(ByVal query As Search.Query, ByVal resultType As Search.SearchResultType)
        query.ResultType = resultType
    End Sub

    <Extension()> Public Sub SetIncludeRelevantResults(ByVal query As Search.Query, ByVal include As Boolean)
        query.IncludeRelevanceResults = include
    End Sub

    <Extension()> Public Sub SetEnableStemming(ByVal query As Search.Query, ByVal enable As Boolean)
        query.EnableStemming = enable
    End Sub

    <Extension()> Public Sub SetTrimDuplicates(ByVal query As Search.Query, ByVal trim As Boolean)
        query.TrimDuplicates = trim
    End Sub

    <Extension()> Public Sub SetQueryText(ByVal query As Search.Query, ByVal queryText As String)
        query.QueryString = queryText
    End Sub

    ''' <summary>The number of results the server counted (the query's Count text; 0 before a search).</summary>
    <Extension()> Public Function GetTotalRows(ByVal query As Search.Query) As Long
        Dim total As Long
        Long.TryParse(query.Count, total)
        Return total
    End Function

    <Extension()> Public Function TotalRows(ByVal query As Search.Query) As Long
        Return GetTotalRows(query)
    End Function

    <Extension()> Public Function GetErrorMessage(ByVal query As Search.Query) As String
        Return query.ErrorMessage
    End Function

    ''' <summary>032's queries carry no scope filter of their own: empty, so the caller adds none.</summary>
    <Extension()> Public Function GetScopeFilter(ByVal query As Search.Query) As String
        Return String.Empty
    End Function

    ' --- 032 Search.Scope ---
    <Extension()> Public Function GetName(ByVal scope As Search.Scope) As String
        Return scope.DisplayName
    End Function

    <Extension()> Public Function GetScopeName(ByVal scope As Search.Scope) As String
        Return scope.DisplayName
    End Function

    ' --- 032 HttpRequestManager ---
    <Extension()> Public Function GetCredential(ByVal manager As HttpRequestManager) As ICredentials
        Return manager.Credentials
    End Function

    ''' <summary>The account of the connection's credential (domain\user; empty for the process's own credential).</summary>
    <Extension()> Public Function GetCurrentUserName(ByVal manager As HttpRequestManager) As String
        Dim credential As NetworkCredential = TryCast(manager.Credentials, NetworkCredential)
        If credential Is Nothing OrElse String.IsNullOrEmpty(credential.UserName) Then Return String.Empty
        Return If(String.IsNullOrEmpty(credential.Domain), credential.UserName, credential.Domain & "\" & credential.UserName)
    End Function

    <Extension()> Public Function GetLoggedOnUser(ByVal manager As HttpRequestManager) As String
        Return GetCurrentUserName(manager)
    End Function

    <Extension()> Public Function ObjectResolver(ByVal manager As HttpRequestManager) As SoapRequestManager
        Return manager.Soap
    End Function

    ''' <summary>The search address dialog's connection (HttpRequestManager.Connect with its status reporter).</summary>
    <Extension()> Public Function ConnectToSPSite(ByVal manager As HttpRequestManager, ByVal url As String, ByVal fileUrl As String, ByVal reporter As WizardViews.ProcessStatusReporter) As SPWeb
        Return manager.Connect(url, fileUrl)
    End Function

    ''' <summary>Connects with the items editor's status reporter (its own messages show; the connection reports none).</summary>
    <Extension()> Public Function Connect(ByVal manager As HttpRequestManager, ByVal url As String, ByVal fileUrl As String, ByVal reporter As WizardViews.ProcessStatusReporter) As SPWeb
        Return manager.Connect(url, fileUrl)
    End Function

    ' --- the connected web (SiteWebContext/SourceSiteContext = 032 SPWeb) under the site pages' and navigators' names ---
    <Extension()> Public Function GetURL(ByVal web As SPWeb) As String
        Return web.Url
    End Function

    ''' <summary>The object that answers the web's server version (BuildVersion): its request manager.</summary>
    <Extension()> Public Function ManagementObject(ByVal web As SPWeb) As HttpRequestManager
        Return web.RequestManager
    End Function

    ''' <summary>The export-items page's connector (032 HttpRequestManager) opens the web with the page's status updater.</summary>
    <Extension()> Public Function OpenWeb(ByVal manager As HttpRequestManager, ByVal url As String, ByVal fileUrl As String, ByVal updater As WizardViews.StatusUpdater) As SPWeb
        Return manager.Connect(url, fileUrl)
    End Function

    ''' <summary>The object resolver of the request manager (its SOAP requests), as the export-items page names it.</summary>
    <Extension()> Public Function GetRequestor(ByVal manager As HttpRequestManager) As SoapRequestManager
        Return manager.Soap
    End Function

    ' --- 032 field owners as the export-items page reads their fields (web, list, folder: the list's) ---
    <Extension()> Public Function Items(ByVal web As SPWeb) As SPFieldCollection
        Return web.Fields
    End Function

    <Extension()> Public Function FieldCollection(ByVal list As SPList) As SPFieldCollection
        Return list.Fields
    End Function

    <Extension()> Public Function FieldCollection(ByVal folder As SPFolder) As SPFieldCollection
        Return folder.ContainingList.Fields
    End Function

    <Extension()> Public Function Items(ByVal fields As SPFieldCollection) As SPFieldCollection
        Return fields
    End Function

    <Extension()> Public Function IsHidden(ByVal field As SPField) As Boolean
        Return field.Hidden
    End Function

    ' --- 032 search rule items as the search rule page reads them ---
    <Extension()> Public Function PropertyType(ByVal condition As SubRuleInfo) As String
        Return condition.Type
    End Function

    <Extension()> Public Function GetSearchParams(ByVal dialog As SearchTunerDialog) As SearchRules
        Return dialog.SearchRules
    End Function

    ' --- a search result (032 SearchRequestResult) as the trial search's collector reads it ---
    <Extension()> Public Function GetSearchResult(ByVal result As Search.SearchRequestResult) As Search.SearchRequestResult
        Return result
    End Function

    ''' <summary>Where the result is: its address.</summary>
    <Extension()> Public Function GetLocationUrls(ByVal result As Search.SearchRequestResult) As String
        Return result.Path
    End Function

    ''' <summary>032's results carry no multi-valued fields: none.</summary>
    <Extension()> Public Function GetMultipleValuefields(ByVal result As Search.SearchRequestResult) As String()
        Return New String() {}
    End Function

    <Extension()> Public Function GetSearchCountInServer(ByVal result As Search.SearchRequestResult) As Long
        Return result.ItemCount
    End Function

    ' --- 015 status reporter as the trial search's collector calls it ---
    <Extension()> Public Function IsSearchWaitCancel(ByVal reporter As WizardViews.ProcessStatusReporter) As Boolean
        Return reporter.IsCancelRequested
    End Function

    <Extension()> Public Sub Reset(ByVal reporter As WizardViews.ProcessStatusReporter)
        reporter.ResetCancel()
    End Sub

    ' --- 032 search rules as the advanced search rule page names them (013's SearchRuleSettings version) ---
    <Extension()> Public Function SearchRules(ByVal settings As SearchRules) As List(Of Rules)
        Return settings.Rules
    End Function

    <Extension()> Public Function [Operator](ByVal subRule As SubRules) As String
        Return subRule.RuleOperator
    End Function

    ' --- 013 TaskSettings: the task's type and its tables of items to export ---
    <Extension()> Public Function GetObjectType(ByVal task As TaskSettings) As String
        Return task.GetExportMode()
    End Function

    <Extension()> Public Function ModuleName(ByVal task As TaskSettings) As String
        Return task.GetExportMode()
    End Function

    <Extension()> Public Function GetTaskTypeName(ByVal task As TaskSettings) As String
        Return task.GetExportMode()
    End Function

    ''' <summary>The task's items to export (013 TaskSettings.ExportItems).</summary>
    <Extension()> Public Function ContentSettings(ByVal task As TaskSettings) As App.ExportFilters.ItemSource
        Return task.ExportItems
    End Function

    ''' <summary>The search export page's name for the task's items to export.</summary>
    <Extension()> Public Function GetContent(ByVal task As TaskSettings) As App.ExportFilters.ItemSource
        Return task.ExportItems
    End Function

    <Extension()> Public Function GetSharePointSettings(ByVal task As TaskSettings) As App.ExportFilters.ItemSource
        Return task.ExportItems
    End Function

    ''' <summary>The reader of the task's items sheet (013 ItemSource: pages of rows, the batch file's too).</summary>
    <Extension()> Public Function GetPagewiseReader(ByVal task As TaskSettings) As App.ExportFilters.ItemSource
        Return task.ExportItems
    End Function

    ''' <summary>Opens the batch file's sheet and counts its rows (ItemSource.Open).</summary>
    <Extension()> Public Function InitializeBatchInfo(ByVal items As App.ExportFilters.ItemSource, ByVal fileName As String, ByVal sheetName As String, ByRef rowCount As Long) As Boolean
        Return items.Open(fileName, sheetName, rowCount)
    End Function

    ' The older batch page's names for the task's items and their reader.
    <Extension()> Public Function BatchItems(ByVal task As TaskSettings) As App.ExportFilters.ItemSource
        Return task.ExportItems
    End Function

    <Extension()> Public Function BatchRecords(ByVal task As TaskSettings) As App.ExportFilters.ItemSource
        Return task.ExportItems
    End Function

    <Extension()> Public Function ReadBatchPayload(ByVal items As App.ExportFilters.ItemSource, ByVal fileName As String, ByVal sheetName As String, ByRef rowCount As Long) As Boolean
        Return items.Open(fileName, sheetName, rowCount)
    End Function

    ''' <summary>The program's name, under the name the older batch page reads it from the log provider.</summary>
    <Extension()> Public Function ProductName(ByVal log As Diagnostics.LogProvider) As String
        Return ApplicationInfo.ProductName
    End Function

    <Extension()> Public Function InitializeMetadataReader(ByVal items As App.ExportFilters.ItemSource, ByVal fileName As String, ByVal sheetName As String, ByRef rowCount As Long) As Boolean
        Return items.Open(fileName, sheetName, rowCount)
    End Function

    ' The task details window's names for the task's readers (its items sheet; the search's items) and name.
    <Extension()> Public Function PagewiseReader(ByVal task As TaskSettings) As App.ExportFilters.ItemSource
        Return task.ExportItems
    End Function

    <Extension()> Public Function viewgroupby(ByVal task As TaskSettings) As App.ExportFilters.ItemSource
        Return task.SearchItems
    End Function

    <Extension()> Public Function SettingsTaskName(ByVal task As TaskSettings) As String
        Return task.TaskName
    End Function

    <Extension()> Public Function SourceFieldsDataSet(ByVal task As TaskSettings) As App.ExportFilters.ItemSource
        Return task.ExportItems
    End Function

    <Extension()> Public Function ListSettings(ByVal task As TaskSettings) As App.ExportFilters.ItemSource
        Return task.ExportItems
    End Function

    <Extension()> Public Function GetListSettings(ByVal task As TaskSettings) As App.ExportFilters.ItemSource
        Return task.ExportItems
    End Function

    ''' <summary>The items of the task's search (013 TaskSettings.SearchItems).</summary>
    <Extension()> Public Function SessionAttachmentSettings(ByVal task As TaskSettings) As App.ExportFilters.ItemSource
        Return task.SearchItems
    End Function

    <Extension()> Public Function BrowserSettings(ByVal task As TaskSettings) As App.ExportFilters.ItemSource
        Return task.SearchItems
    End Function

    <Extension()> Public Function GetWorkspaceSettings(ByVal task As TaskSettings) As App.ExportFilters.ItemSource
        Return task.SearchItems
    End Function

    ' --- 013 ItemSource ---
    <Extension()> Public Sub RemoveFile(ByVal items As App.ExportFilters.ItemSource, ByVal itemId As Object, ByVal location As Object)
        items.DeleteRow(CStr(itemId), CStr(location))
    End Sub

    <Extension()> Public Sub RemoveQueryResultset(ByVal items As App.ExportFilters.ItemSource, ByVal itemId As String, ByVal location As String)
        items.DeleteRow(itemId, location)
    End Sub

    <Extension()> Public Sub RemoveRowForFileSystem(ByVal items As App.ExportFilters.ItemSource, ByVal itemId As String, ByVal location As String)
        items.DeleteRow(itemId, location)
    End Sub

    ''' <summary>Gives the item a new export location (the editor's change-location).</summary>
    <Extension()> Public Sub AddNewRow(ByVal items As App.ExportFilters.ItemSource, ByVal itemId As String, ByVal location As String, ByVal newLocation As String)
        items.UpdateValue(itemId, location, newLocation)
    End Sub

    ' --- 015 status reporter ---
    <Extension()> Public Sub SetBusy(ByVal reporter As WizardViews.ProcessStatusReporter, ByVal busy As Boolean)
        reporter.ProgressVisible = busy
    End Sub

    <Extension()> Public Sub SetIndeterminate(ByVal reporter As WizardViews.ProcessStatusReporter, ByVal indeterminate As Boolean)
        reporter.ProgressMarquee = indeterminate
    End Sub

    <Extension()> Public Sub StartProgress(ByVal reporter As WizardViews.ProcessStatusReporter, ByVal statusText As String)
        reporter.ProgressVisible = True
        reporter.UpdateStatus(statusText)
    End Sub

    <Extension()> Public Sub EnableCancel(ByVal reporter As WizardViews.ProcessStatusReporter, ByVal enabled As Boolean)
        reporter.CancelEnabled = enabled
    End Sub

    <Extension()> Public Function ProgressForm(ByVal reporter As WizardViews.ProcessStatusReporter) As Form
        Return reporter.Dialog
    End Function

    <Extension()> Public Function ActionName(ByVal e As WizardViews.ActionEventArgs) As String
        Return e.GetStatusKey()
    End Function

    ''' <summary>The key of the work the status dialog runs (027's WizardViews.ProgressEventArgs: its process name).</summary>
    ''' <summary>The key of the page the paged view asks for (its Next/Back).</summary>
    <Extension()> Public Function ButtonPressed(ByVal e As WizardViews.ActionEventArgs) As String
        Return e.GetStatusKey()
    End Function

    <Extension()> Public Function GetProcessUniqueIdentifier(ByVal e As WizardViews.ProgressEventArgs) As String
        Return e.ProcessName
    End Function

End Module

''' <summary>The address of the web that holds a page (032 SPSite.GetWebUrl).</summary>
Public NotInheritable Class SiteUrlUtility

    Private Sub New()
    End Sub

    Public Shared Function GetCurrentWebUrl(ByVal pageUrl As String, ByVal manager As HttpRequestManager) As String
        Return SPSite.GetWebUrl(pageUrl, manager)
    End Function

End Class

''' <summary>The program's name, which the site connections hand to the request manager.</summary>
Public NotInheritable Class AppConfiguration

    Private Sub New()
    End Sub

    Public Shared Function GetApplicationName() As String
        Return ApplicationInfo.ProductName
    End Function

    ''' <summary>What the search address dialog hands to the request manager in the same place (the program's name).</summary>
    Public Shared Function GetCurrentSTSCredentials() As String
        Return GetApplicationName()
    End Function

End Class

Namespace PathHelpers

    ''' <summary>A folder path in its full form without a trailing separator (the items editor compares a typed path with it).</summary>
    Public NotInheritable Class UrlHelper

        Private Sub New()
        End Sub

        Public Shared Function NormalizePath(ByVal folderPath As String) As String
            Return IO.Path.GetFullPath(folderPath).TrimEnd(IO.Path.DirectorySeparatorChar, IO.Path.AltDirectorySeparatorChar)
        End Function

    End Class

End Namespace


Namespace ConfigHelpers

    Partial Class AppDataPaths

        ''' <summary>The program's data folder (the items editor's export folder for items without files).</summary>
        Public Shared Function GetApplicationDataFolder() As String
            Return GetDataFolder()
        End Function

        Public Shared Function GetMyDocumentsPath() As String
            Return GetDefaultExportFolder()
        End Function

        ''' <summary>The folder of the favorites file (as the favorites form keeps it).</summary>
        Public Shared Function GetFolderPath() As String
            Return GetLocalStoragePath()
        End Function

        ''' <summary>The program's folder (the task report's pages are read from there).</summary>
        Public Shared Function InstallationDirectory() As String
            Return AppDomain.CurrentDomain.BaseDirectory
        End Function

        ''' <summary>The folder of the saved tasks (013 TaskBase.TasksRoot: each task in a folder of its name).</summary>
        Public Shared Function SettingsDirectory() As String
            Return Pelvera.SPListX.TaskBase.TasksRoot
        End Function

        Public Shared ReadOnly Property DataFolder As String
            Get
                Return GetLocalStoragePath()
            End Get
        End Property

    End Class

    Friend NotInheritable Class NativeMethods

        Private Sub New()
        End Sub

        ''' <summary>Locks the window's redrawing; IntPtr.Zero releases the lock (user32's LockWindowUpdate).</summary>
        Public Shared Function LockWindowUpdate(ByVal windowHandle As IntPtr) As Boolean
            Return Pelvera.Windows.Application.UI.UIManagement.LockWindowUpdate(windowHandle)
        End Function

    End Class

    ''' <summary>The stored logon profiles of the trial search's users (016's profile store, as the site pages keep them).</summary>
    Partial Class CredentialStore

        Public Shared Function IsTrialUserAdded(ByVal userName As String) As Boolean
            Return AppEnvironment.CredentialHelper.IsProfileExists(userName)
        End Function

        Public Shared Function GetTrialCredential(ByVal userName As String) As NetworkCredential
            Return TryCast(AppEnvironment.CredentialHelper.GetNetworkCredential(userName), NetworkCredential)
        End Function

        Public Shared Function AddTrialUser(ByVal userName As String, ByVal password As String) As Boolean
            Return AppEnvironment.CredentialHelper.AddProfile(userName, password)
        End Function

        Public Shared Function UpdateTrialUser(ByVal userName As String, ByVal password As String) As Boolean
            Return AppEnvironment.CredentialHelper.UpdateProfile(userName, password)
        End Function

        ''' <summary>The signed-in Windows account (domain\user).</summary>
        Public Shared Function GetEncryptedCurrentSignedInUserName() As String
            Return Environment.UserDomainName & "\" & Environment.UserName
        End Function

        Public Shared Function GetCurrentNetworkCredential() As NetworkCredential
            Return CredentialCache.DefaultNetworkCredentials
        End Function

        ' The search address dialog's names for the same.
        Public Shared Function IsExistDomainUserName(ByVal userName As String) As Boolean
            Return IsTrialUserAdded(userName)
        End Function

        Public Shared Function GetCurrentCredentialUserString() As String
            Return GetEncryptedCurrentSignedInUserName()
        End Function

        Public Shared Function GetCurrentCredential() As NetworkCredential
            Return GetCurrentNetworkCredential()
        End Function

    End Class

    Partial Class SettingsSerializer(Of T As Class)

        Public Shared Function Deserialize(ByVal filePath As String) As T
            Return Load(filePath)
        End Function

    End Class

End Namespace

Namespace WizardViews

    ''' <summary>
    ''' The status updater under the export-items page's names: the keyed work is raised as StatusChanged, with 027's
    ''' ProgressEventArgs (the page reads its key and argument), in place of the reporter's own StatusChanged.
    ''' </summary>
    Partial Public Class StatusUpdater

        Public Shadows Event StatusChanged(ByVal sender As Object, ByVal e As ProgressEventArgs)

        ''' <summary>Whether the page's work is running (set by the page around each piece of work).</summary>
        Public Property IsRunning As Boolean

        ''' <summary>A running bar while the work of unknown length goes on.</summary>
        Public WriteOnly Property IsBusy As Boolean
            Set(ByVal value As Boolean)
                ProgressMarquee = value
            End Set
        End Property

        Public Sub ShowStatus(ByVal statusText As String)
            UpdateStatus(statusText)
        End Sub

        ''' <summary>Shows the status dialog over the owner and raises StatusChanged with the key and argument on its worker.</summary>
        Public Sub ReportStatus(ByVal owner As Object, ByVal key As String, ByVal argument As Object)
            Run(owner, key, argument)
        End Sub

        Private Sub OnStatusChangedProcessing(ByVal sender As Object, ByVal e As ProcessingEventArgs) Handles Me.Processing
            RaiseEvent StatusChanged(sender, New ProgressEventArgs(e.Key, e.Argument))
        End Sub

    End Class

End Namespace

Namespace AppEnvironment

    ''' <summary>The export-items page's names for the stored logon profiles and the signed-in account.</summary>
    Partial Public Class CredentialHelper

        ''' <summary>Whether the account has a stored logon profile (whose credentials the page then takes).</summary>
        Public Shared Function IsWellFormedDomainUser(ByVal userName As String) As Boolean
            Return IsProfileExists(userName)
        End Function

        Public Shared Function GetDomainCredentials(ByVal userName As String) As ICredentials
            Return GetNetworkCredential(userName)
        End Function

        ''' <summary>The signed-in Windows account (domain\user).</summary>
        Public Shared Function GetCurrentUser() As String
            Return Environment.UserDomainName & "\" & Environment.UserName
        End Function

        Public Shared Function GetDefaultUserCreds() As ICredentials
            Return CredentialCache.DefaultNetworkCredentials
        End Function

    End Class

End Namespace

Namespace ActivityReports

    ''' <summary>
    ''' The folder traversal choice of an item to export (App.ImportOptions.ImportOptionsDialog) as the export-items page
    ''' opens it: with the item's field titles (whose value may tag the exported folders) and the folder tag it keeps.
    ''' </summary>
    Public Class FolderTraversalDialog
        Inherits App.ImportOptions.ImportOptionsDialog

        Private ReadOnly _fields As List(Of String)

        Public Sub New(ByVal fields As List(Of String))
            MyBase.New()
            _fields = fields
        End Sub

        Public Sub New(ByVal mustEnableOptions As Boolean, ByVal fields As List(Of String))
            MyBase.New(mustEnableOptions)
            _fields = fields
        End Sub

        ''' <summary>The field titles of the item's web, list or folder (Nothing when not fetched).</summary>
        Public ReadOnly Property Fields As List(Of String)
            Get
                Return _fields
            End Get
        End Property

        ''' <summary>The field whose value tags the item's folders (kept as the page gives it).</summary>
        Public Property FolderTag As String

    End Class

End Namespace

Namespace WizardViews

    ''' <summary>The status updater under the search export page's names (its work event, title, running bar, parent).</summary>
    Partial Public Class StatusUpdater

        Public Event StatusUpdateCanceled(ByVal sender As Object, ByVal e As ProgressEventArgs)
        ''' <summary>The same work event under the batch source page's name.</summary>
        Public Event InvokeProcess(ByVal sender As Object, ByVal e As ProgressEventArgs)

        Public Sub SetTitle(ByVal statusText As String)
            UpdateStatus(statusText)
        End Sub

        Public WriteOnly Property ReportIndeterminedProgress As Boolean
            Set(ByVal value As Boolean)
                ProgressMarquee = value
            End Set
        End Property

        ''' <summary>Shows the status dialog over the owner and raises StatusUpdateCanceled with the key on its worker.</summary>
        Public Sub AddOrRemove(ByVal owner As Object, ByVal key As String, ByVal argument As Object)
            Run(owner, key, argument)
        End Sub

        ''' <summary>The status dialog, the owner of the messages shown while it runs.</summary>
        Public Function GetParentWin32Win32Handle() As IWin32Window
            Return Dialog
        End Function

        Private Sub OnAddOrRemove(ByVal sender As Object, ByVal e As ProcessingEventArgs) Handles Me.Processing
            Dim args As New ProgressEventArgs(e.Key, e.Argument)
            RaiseEvent StatusUpdateCanceled(sender, args)
            RaiseEvent InvokeProcess(sender, args)
        End Sub

    End Class

End Namespace

Namespace WizardViews

    ''' <summary>The status reporter under the search address dialog's names (its work event, busy flag, text, progress area).</summary>
    Partial Public Class ProcessStatusReporter

        Public Event DoSomeProcess(ByVal sender As Object, ByVal e As ActionEventArgs)

        Public WriteOnly Property DatasInProcess As Boolean
            Set(ByVal value As Boolean)
                ProgressMarquee = value
            End Set
        End Property

        Public WriteOnly Property ProcessText As String
            Set(ByVal value As String)
                UpdateStatus(value)
            End Set
        End Property

        Public WriteOnly Property ProgressAreaVisible As Boolean
            Set(ByVal value As Boolean)
                ProgressVisible = value
            End Set
        End Property

        Public Sub PerformTask(ByVal owner As Object, ByVal key As String, ByVal argument As Object)
            Run(owner, key, argument)
        End Sub

        Private Sub OnPerformTask(ByVal sender As Object, ByVal e As ProcessingEventArgs) Handles Me.Processing
            RaiseEvent DoSomeProcess(sender, New ActionEventArgs(e.Key))
        End Sub

    End Class

End Namespace

Namespace ItemImport

    Partial Public Class SearchUrlForm

        ''' <summary>The site connector and the connected web of the search address dialog.</summary>
        Private oProvider As ITreeViewEventHandler
        Private PSearchcriteria As Pelvera.SharePoint.Remoting.SPWeb

    End Class

End Namespace

Namespace AppEnvironment

    ''' <summary>The search export page's folders: its data folder (where the favorites are kept) and the program's folder.</summary>
    Partial Public Class AppPaths

        Public Shared Function DataPath() As String
            Return ConfigHelpers.AppDataPaths.GetLocalStoragePath()
        End Function

        Public Shared Function InstallPath() As String
            Return AppDomain.CurrentDomain.BaseDirectory
        End Function

    End Class

End Namespace

Namespace SettingsStorage

    ''' <summary>The search export page's names for the XML settings store.</summary>
    Partial Public Class SettingsFileStore(Of T As Class)

        Public Shared Function DeserializeFromXmlFile(ByVal filePath As String) As T
            Return LoadFromXml(filePath)
        End Function

        Public Shared Sub SerializeToXmlFile(ByVal settings As T, ByVal filePath As String)
            SaveToXml(settings, filePath)
        End Sub

    End Class

End Namespace

Namespace WizardViews

    ''' <summary>The key of the work the user cancelled.</summary>
    Public Class LoadRequestEventArgs
        Inherits EventArgs

        Public Sub New(ByVal key As String)
            Me.Key = key
        End Sub

        Public ReadOnly Property Key As String

    End Class

    ''' <summary>The status reporter under the paged view's names (PagedExportForm): its work and cancel events, abort button, messages.</summary>
    Partial Public Class ProcessStatusReporter

        Public Event WorkPerformed(ByVal sender As Object, ByVal e As ActionEventArgs)
        Public Event UserCancelled(ByVal sender As Object, ByVal e As LoadRequestEventArgs)

        ''' <summary>Shows the status dialog over the owner and raises WorkPerformed with the key on its worker.</summary>
        Public Overloads Sub UpdateStatus(ByVal owner As Object, ByVal key As String, ByVal argument As Object)
            Run(owner, key, argument)
        End Sub

        Public Sub EnableAbort(ByVal enabled As Boolean)
            CancelEnabled = enabled
        End Sub

        Public Sub ShowAbortButton(ByVal visible As Boolean)
            CancelEnabled = visible
        End Sub

        Public Sub AddMessage(ByVal statusText As String, ByVal percentage As Integer)
            UpdateStatus(statusText, percentage)
        End Sub

        Public Function GetParent() As Form
            Return Dialog
        End Function

        Public ReadOnly Property IsWorkCanceled As Boolean
            Get
                Return IsCancelRequested
            End Get
        End Property

        Private Sub OnWorkPerformed(ByVal sender As Object, ByVal e As ProcessingEventArgs) Handles Me.Processing
            RaiseEvent WorkPerformed(sender, New ActionEventArgs(e.Key))
        End Sub

        Private Sub OnWorkFinished(ByVal sender As Object, ByVal e As FinishedEventArgs) Handles Me.Finished
            If IsCancelRequested Then RaiseEvent UserCancelled(sender, New LoadRequestEventArgs(e.Key))
        End Sub

    End Class

End Namespace

Namespace ItemImport

    ''' <summary>A text file shown read-only (the task details window's execution log); an empty or missing path shows nothing.</summary>
    Public Class PreviewDialog
        Inherits Form

        Public Sub New(ByVal filePath As String)
            Text = ApplicationInfo.Title
            Size = New Drawing.Size(640, 420)
            StartPosition = FormStartPosition.CenterParent
            Dim content As New TextBox With {.Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both, .Dock = DockStyle.Fill, .WordWrap = False}
            If Not String.IsNullOrEmpty(filePath) AndAlso IO.File.Exists(filePath) Then
                content.Text = IO.File.ReadAllText(filePath)
            End If
            Controls.Add(content)
        End Sub

    End Class

End Namespace
