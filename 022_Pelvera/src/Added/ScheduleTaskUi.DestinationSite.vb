' What the destination page of the export-task wizard (ScheduleTaskUi/DestinationSitePage) calls and no file of the
' first commit holds, written from its calls or joined to the built classes that do the same under other names:
' - WizardViews.BackgroundTaskRunner / TaskEventArgs: 027's WizardViews.BackgroundTask (017's ProcessStatusUpdater) and its
'   ProgressEventArgs, with the start event under the name the page handles;
' - RemoteConnection.WebConnection: 027's ConnectionTypes.ClientConnection (032's
'   HttpRequestManager), whose connect hands out the connected web as RemoteSiteModel.ConnectedSiteInfo
'   (027's ConnectionTypes.SiteItemInfo: its URL, Dispose) with the object found at a URL and the server's version;
'   a site that can't be opened is RemoteSiteModel.SiteOpenException;
' - ListUpdaterEngine.__nc9da59e6f92725ceed51187c: whether a site opens through a connection;
' - ExportTaskViews.TaskWizardState: the export-task wizard's navigator holding the task, site and lists its pages
'   share (the wizard whose views it orders stands in no file: MustInherit);
' - ExportTaskViews.RuleEditorDialog = UpdateConditionsDialog, ExportTaskViews.MetadataDetailsDialog =
'   MetadataOptionsDialog (BdcRecordLookup's RuleEditorForm/MetadataUpdateForm are the same dialogs again), on the
'   032 list and web that the page's remote list wraps;
' - PageDialogs.BrowseDialog: the site browser (a plain form: the connected web's lists, the chosen list's fields; OK sets the
'   task's target library); PageDialogs.CredentialsDialog: 032's CredentialDialog with the save-password choice;
' - AppHost.WindowRedrawLock = 027's Contracts.GridHelper; Logging.LogHost.GetErrorLogWriter = the error log writer;
' - string tables ExportTaskViews.ap and MessageText's members: placeholders (their own names).
Imports System.Net
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.Windows.Application.Logging
Imports RemoteSite = RemoteSiteModel.ConnectedSiteInfo
Imports RemoteListItem = RemoteSiteModel.SiteList
Imports UpdatingTaskSettings = Pelvera.DocKIT.AllList.Updating.Model.TaskSettings

Namespace WizardViews

    ''' <summary>027's BackgroundTask: the named process runs in the handler of WorkStarted.</summary>
    Public Class BackgroundTaskRunner
        Inherits BackgroundTask

        Public Event WorkStarted(ByVal sender As Object, ByVal e As TaskEventArgs)

        Public Sub New(ByVal supportsCancel As Boolean)
            MyBase.New(supportsCancel)
        End Sub

        Private Sub OnUpdateStatus(ByVal sender As Object, ByVal e As ProgressEventArgs) Handles MyBase.UpdateStatus
            RaiseEvent WorkStarted(sender, New TaskEventArgs(e.ProcessName, e.ProcessStartInfo))
        End Sub
    End Class

    Public Class TaskEventArgs
        Inherits ProgressEventArgs

        Public Sub New(ByVal processName As String, ByVal processStartInfo As Object)
            MyBase.New(processName, processStartInfo)
        End Sub
    End Class

End Namespace

Namespace RemoteConnection

    ''' <summary>The site connection (027's ClientConnection) handing out the connected web as the page holds it.</summary>
    Public Class WebConnection
        Inherits ConnectionTypes.ClientConnection

        Public Sub New(ByVal credentials As ICredentials, ByVal requestParity As String, ByVal provider As StsProvider, ByVal parentWindow As System.Windows.Forms.Form)
            MyBase.New(credentials, requestParity, provider, parentWindow)
        End Sub

        ''' <summary>Whether the site is read through the client object model (the task's UseCsomApi).</summary>
        Public Sub UseClientObjectModel(ByVal useCsomApi As Boolean)
            Me.UseCsomApi = useCsomApi
        End Sub

        ''' <summary>Connects to the web at a URL; a web that can't be opened throws, with the cause inside.</summary>
        Public Shadows Function ConnectToWeb(ByVal url As String, Optional ByRef fileUrl As String = "") As RemoteSite
            Dim web As SPWeb
            Try
                web = Connect(url, fileUrl)
            Catch ex As Exception
                Throw New RemoteSiteModel.SiteOpenException(ex.Message, ex)
            End Try
            If web Is Nothing Then Throw New RemoteSiteModel.SiteOpenException(url, Nothing)
            Return New RemoteSite(web, Me)
        End Function
    End Class

End Namespace

Namespace RemoteSiteModel

    ''' <summary>A connected web (027's SiteItemInfo): the objects at its URLs and its server's version.</summary>
    Public Class ConnectedSiteInfo
        Inherits ConnectionTypes.SiteItemInfo

        Private ReadOnly _web As SPWeb

        Public Sub New(ByVal web As SPWeb, ByVal connection As ConnectionTypes.ClientConnection)
            MyBase.New(web, connection)
            _web = web
        End Sub

        ''' <summary>The 032 web behind this one.</summary>
        Public ReadOnly Property SiteWeb As SPWeb
            Get
                Return _web
            End Get
        End Property

        ''' <summary>The object at a URL of this web (the web itself, a list, a folder or a file) and its kind; Nothing and
        ''' Unknown when nothing is there.</summary>
        Public Function GetObjectAtUrl(ByVal url As String, ByRef objectType As RemoteObjectType) As Object
            objectType = RemoteObjectType.Unknown
            If String.IsNullOrEmpty(url) Then Return Nothing
            Dim target As String = url.Trim().TrimEnd("/"c)
            If String.Equals(target, _web.Url.TrimEnd("/"c), StringComparison.OrdinalIgnoreCase) Then
                objectType = RemoteObjectType.Web
                Return _web
            End If
            Dim list As SPList = _web.GetList(target)
            If list IsNot Nothing AndAlso String.Equals(target, ListUrl(list), StringComparison.OrdinalIgnoreCase) Then
                objectType = RemoteObjectType.List
                Return New RemoteListItem(list)
            End If
            Dim folder As SPFolder = _web.GetFolder(target)
            If folder IsNot Nothing Then
                objectType = RemoteObjectType.Folder
                Return folder
            End If
            Dim file As SPFile = _web.GetFile(target)
            If file IsNot Nothing Then
                objectType = RemoteObjectType.File
                Return file
            End If
            Return Nothing
        End Function

        ''' <summary>A list's address: its absolute URL, else its folder on the web's server.</summary>
        Public Function ListUrl(ByVal list As SPList) As String
            If Not String.IsNullOrEmpty(list.AbsoluteUrl) Then Return list.AbsoluteUrl.TrimEnd("/"c)
            If String.IsNullOrEmpty(list.OriginalServerRelativeUrl) Then Return String.Empty
            Return New Uri(_web.Url).GetLeftPart(UriPartial.Authority) & list.OriginalServerRelativeUrl.TrimEnd("/"c)
        End Function

        ''' <summary>The version of the web's server.</summary>
        Public Function GetObjectVersion() As ServerVersion
            Return New ServerVersion(_web.Version)
        End Function

        Public Class ServerVersion
            Private ReadOnly _version As SPVersion

            Public Sub New(ByVal version As SPVersion)
                _version = version
            End Sub

            ''' <summary>The server's version family (SharePoint 2003 is 0).</summary>
            Public Function GetServerFamily() As SPVersionFamily
                If _version Is Nothing Then Return SPVersionFamily.Unknown
                Return _version.Family
            End Function
        End Class
    End Class

    ''' <summary>A site that can't be opened: the cause is the inner exception (a SOAP fault, a web error…).</summary>
    Public Class SiteOpenException
        Inherits Exception

        Public Sub New(ByVal message As String, ByVal innerException As Exception)
            MyBase.New(message, innerException)
        End Sub
    End Class

End Namespace

Namespace ListUpdaterEngine

    Public NotInheritable Class __nc9da59e6f92725ceed51187c
        Private Sub New()
        End Sub

        ''' <summary>Whether the web at a URL opens through the connection.</summary>
        Public Shared Function CanConnect(ByVal url As String, ByVal connection As HttpRequestManager) As Boolean
            Try
                Return connection.Connect(url) IsNot Nothing
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(__nc9da59e6f92725ceed51187c), url, ex.Message)
                Return False
            End Try
        End Function
    End Class

End Namespace

Namespace ExportTaskViews

    ''' <summary>The export-task wizard's navigator: the task and what its pages hand each other (the connected site,
    ''' the target list, the list chosen on the destination page, whether the site is supported).</summary>
    Public MustInherit Class TaskWizardState
        Inherits Pelvera.Windows.Application.UI.NavigatorBase

        Public CurrentSettings As UpdatingTaskSettings
        Public DestinationWeb As RemoteSite
        Public DestinationList As RemoteListItem
        Public ChosenList As RemoteListItem
        Public IsSiteSupported As Boolean

        Protected Sub New(ByVal containerPanel As Panel, ByVal settings As UpdatingTaskSettings)
            MyBase.New(containerPanel)
            CurrentSettings = settings
        End Sub
    End Class

    ''' <summary>The rule conditions dialog (UpdateConditionsDialog) on the 032 list of a remote list.</summary>
    Public Class RuleEditorDialog
        Inherits Pelvera.Dockit.AllList.UIManagement.UpdateConditionsDialog

        Public Sub New(ByVal settings As UpdatingTaskSettings, ByVal list As RemoteListItem, ByVal viewName As String, ByVal credentials As ICredentials)
            MyBase.New(settings, If(list Is Nothing, Nothing, list.List), viewName, credentials)
        End Sub
    End Class

    ''' <summary>The metadata options dialog (MetadataOptionsDialog) on the 032 web and list of a remote list.</summary>
    Public Class MetadataDetailsDialog
        Inherits Pelvera.Dockit.AllList.UIManagement.MetadataOptionsDialog

        Public Sub New(ByVal web As SPWeb, ByVal list As RemoteListItem, ByVal settings As UpdatingTaskSettings,
                       ByVal navigator As Pelvera.Windows.Application.UI.INavigator, ByVal credentials As ICredentials)
            MyBase.New(web, list.List, settings, navigator, credentials)
        End Sub
    End Class

    ''' <summary>String table (hidden: placeholders, their own names).</summary>
    Friend NotInheritable Class ap
        Private Sub New()
        End Sub

        Public Shared Function acp() As String
            Return NameOf(acp)
        End Function
    End Class

End Namespace

Namespace PageDialogs

    ''' <summary>
    ''' The destination page's site browser: the connected web (ConnectedSite) and its lists in a tree, the chosen list's fields
    ''' beside it, the tab of the page to return to (ShowMetadataTab: the metadata tab). OK sets the task's target library to the
    ''' chosen list (or the web) and marks the site as connected (ConnectedUrl).
    ''' </summary>
    Public Class BrowseDialog
        Inherits System.Windows.Forms.Form

        Public ReadOnly SiteTree As New TreeView With {.Dock = DockStyle.Fill, .HideSelection = False}
        Public ReadOnly FieldList As New ListView With {.Dock = DockStyle.Fill, .View = View.List}
        Public ReadOnly SiteLabel As New Label With {.Dock = DockStyle.Top, .AutoSize = False, .Height = 20}
        Public ReadOnly PageTabs As New TabControl With {.Dock = DockStyle.Bottom, .Height = 26}

        Public ConnectedUrl As String = String.Empty
        Public ShowMetadataTab As Boolean
        Public FoundObjectType As RemoteObjectType
        Public FoundObject As Object
        Public TaskSettings As UpdatingTaskSettings
        Public ConnectedSite As RemoteSite
        Public SiteCredentials As ICredentials
        Public ReloadTree As Boolean

        Public Sub New()
            Dim split As New SplitContainer With {.Dock = DockStyle.Fill}
            split.Panel1.Controls.Add(SiteTree)
            split.Panel2.Controls.Add(FieldList)
            AddHandler SiteTree.AfterSelect, AddressOf SiteTree_AfterSelect
            PageTabs.TabPages.Add(New TabPage(MessageText.bvy))
            PageTabs.TabPages.Add(New TabPage(MessageText.bwa))
            Dim okButton As New Button With {.Text = NameOf(DialogResult.OK), .DialogResult = DialogResult.OK}
            Dim cancelButton As New Button With {.Text = NameOf(DialogResult.Cancel), .DialogResult = DialogResult.Cancel}
            Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 32, .FlowDirection = FlowDirection.RightToLeft}
            buttons.Controls.AddRange(New Control() {cancelButton, okButton})
            Controls.AddRange(New Control() {split, PageTabs, SiteLabel, buttons})
            AcceptButton = okButton
            CancelButton = cancelButton
            Size = New Drawing.Size(560, 420)
            StartPosition = FormStartPosition.CenterParent
        End Sub

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            MyBase.OnLoad(e)
            PageTabs.SelectedIndex = If(ShowMetadataTab, 0, 1)
            If ReloadTree Then SiteTree.Nodes.Clear()
            If SiteTree.Nodes.Count = 0 AndAlso ConnectedSite IsNot Nothing Then
                Dim root As TreeNode = SiteTree.Nodes.Add(ConnectedSite.SiteWeb.Url)
                root.Tag = ConnectedSite.SiteWeb.Url
                For Each list As SPList In ConnectedSite.SiteWeb.Lists
                    If list.Hidden Then Continue For
                    root.Nodes.Add(New TreeNode(list.Title) With {.Tag = ConnectedSite.ListUrl(list)})
                Next
                root.Expand()
            End If
            SiteLabel.Text = If(ConnectedSite Is Nothing, String.Empty, ConnectedSite.SiteWeb.Url)
            ' The object the page found at its address is chosen again.
            If FoundObjectType = RemoteObjectType.List AndAlso TypeOf FoundObject Is RemoteListItem AndAlso SiteTree.Nodes.Count > 0 Then
                Dim listUrl As String = ConnectedSite.ListUrl(DirectCast(FoundObject, RemoteListItem).List)
                For Each node As TreeNode In SiteTree.Nodes(0).Nodes
                    If String.Equals(CStr(node.Tag), listUrl, StringComparison.OrdinalIgnoreCase) Then SiteTree.SelectedNode = node
                Next
            End If
        End Sub

        Private Sub SiteTree_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs)
            FieldList.Items.Clear()
            If e.Node.Parent Is Nothing OrElse ConnectedSite Is Nothing Then Return
            Dim list As SPList = ConnectedSite.SiteWeb.GetList(CStr(e.Node.Tag))
            If list Is Nothing Then Return
            For Each field As SPField In list.Fields
                If Not field.Hidden Then FieldList.Items.Add(field.Title)
            Next
        End Sub

        Protected Overrides Sub OnFormClosing(ByVal e As FormClosingEventArgs)
            If DialogResult = DialogResult.OK Then
                If SiteTree.SelectedNode Is Nothing OrElse ConnectedSite Is Nothing Then
                    e.Cancel = True
                Else
                    TaskSettings.DestinationSite.TargetLibraryUrl = CStr(SiteTree.SelectedNode.Tag)
                    ConnectedUrl = ConnectedSite.GetObjectUrl()
                End If
            End If
            MyBase.OnFormClosing(e)
        End Sub
    End Class

    ''' <summary>032's login dialog as the destination page fills and reads it: current user (UseCurrentUser), account (AccountName),
    ''' save the password (s8rylZ), and AccountChanged = 1 when the account differs from the one it was opened with.</summary>
    Public Class CredentialsDialog
        Inherits Pelvera.SharePoint.Remoting.UI.Utilities.CredentialDialog

        Private ReadOnly savePasswordBox As New CheckBox With {.Dock = DockStyle.Bottom, .Text = NameOf(s8rylZ)}
        Private openedWithCurrentUser As Boolean
        Private openedWithAccount As String

        Public Sub New()
            Controls.Add(savePasswordBox)
        End Sub

        Public Property UseCurrentUser As Boolean
            Get
                Return UseCurrentUserContext
            End Get
            Set(ByVal value As Boolean)
                UseCurrentUserContext = value
            End Set
        End Property

        Public Property AccountName As String
            Get
                Return UserName
            End Get
            Set(ByVal value As String)
                UserName = value
            End Set
        End Property

        Public Property s8rylZ As Boolean
            Get
                Return savePasswordBox.Checked
            End Get
            Set(ByVal value As Boolean)
                savePasswordBox.Checked = value
            End Set
        End Property

        Public ReadOnly Property AccountChanged As Integer
            Get
                Return If(UseCurrentUser <> openedWithCurrentUser OrElse Not String.Equals(AccountName, openedWithAccount, StringComparison.OrdinalIgnoreCase), 1, 0)
            End Get
        End Property

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            openedWithCurrentUser = UseCurrentUser
            openedWithAccount = AccountName
            MyBase.OnLoad(e)
        End Sub
    End Class

End Namespace

Namespace AppHost

    ''' <summary>The painting lock of a window (027's Contracts.GridHelper); IntPtr.Zero ends it.</summary>
    Friend NotInheritable Class WindowRedrawLock
        Private Sub New()
        End Sub

        Public Shared Sub LockWindowPainting(ByVal handle As IntPtr)
            Contracts.GridHelper.LockWindowPainting(handle)
        End Sub
    End Class

End Namespace

Namespace Logging

    Partial Public NotInheritable Class LogHost
        ''' <summary>Logger under the name that ScheduleTaskUi/DestinationSitePage writes to.</summary>
        Public Shared ReadOnly Property GetErrorLogWriter() As IErrorLogWriter
            Get
                Return Logger
            End Get
        End Property
    End Class

End Namespace

' The page's and its designer's MessageText members (hidden: placeholders, their own names).
Partial Friend NotInheritable Class MessageText
    Public Const [bbl] As String = NameOf([bbl])
    Public Const [bbs] As String = NameOf([bbs])
    Public Const [biv] As String = NameOf([biv])
    Public Const [bvn] As String = NameOf([bvn])
    Public Const [bvo] As String = NameOf([bvo])
    Public Const [bvp] As String = NameOf([bvp])
    Public Const [bvq] As String = NameOf([bvq])
    Public Const [bvr] As String = NameOf([bvr])
    Public Const [bvs] As String = NameOf([bvs])
    Public Const [bvt] As String = NameOf([bvt])
    Public Const [bvu] As String = NameOf([bvu])
    Public Const [bvv] As String = NameOf([bvv])
    Public Const [bvw] As String = NameOf([bvw])
    Public Const [bvx] As String = NameOf([bvx])
    Public Const [bvy] As String = NameOf([bvy])
    Public Const [bvz] As String = NameOf([bvz])
    Public Const [bwa] As String = NameOf([bwa])
    Public Const [bwb] As String = NameOf([bwb])
    Public Const [bwc] As String = NameOf([bwc])
    Public Const [bwd] As String = NameOf([bwd])
    Public Const [bwe] As String = NameOf([bwe])
    Public Const [bwf] As String = NameOf([bwf])
    Public Const [bwg] As String = NameOf([bwg])
    Public Const [bwh] As String = NameOf([bwh])
    Public Const [bwi] As String = NameOf([bwi])
    Public Const [bwj] As String = NameOf([bwj])
    Public Const [bwk] As String = NameOf([bwk])
    Public Const [bwl] As String = NameOf([bwl])
    Public Const [bwm] As String = NameOf([bwm])
    Public Const [bwn] As String = NameOf([bwn])
    Public Const [bwo] As String = NameOf([bwo])
    Public Const [bwp] As String = NameOf([bwp])
    Public Const [bwq] As String = NameOf([bwq])
    Public Const [bwr] As String = NameOf([bwr])
    Public Const [bws] As String = NameOf([bws])
    Public Const [bwt] As String = NameOf([bwt])
    Public Const [bwu] As String = NameOf([bwu])
    Public Const [bwv] As String = NameOf([bwv])
    Public Const [bww] As String = NameOf([bww])
    Public Const [bwx] As String = NameOf([bwx])
    Public Const [bwy] As String = NameOf([bwy])
    Public Const [bwz] As String = NameOf([bwz])
    Public Const [bxa] As String = NameOf([bxa])
    Public Const [bxb] As String = NameOf([bxb])
    Public Const [bxc] As String = NameOf([bxc])
    Public Const [bxd] As String = NameOf([bxd])
    Public Const [bxe] As String = NameOf([bxe])
    Public Const [bxf] As String = NameOf([bxf])
    Public Const [bxg] As String = NameOf([bxg])
    Public Const [bxh] As String = NameOf([bxh])
    Public Const [bxi] As String = NameOf([bxi])
    Public Const [bxj] As String = NameOf([bxj])
    Public Const [bxk] As String = NameOf([bxk])
    Public Const [bxl] As String = NameOf([bxl])
    Public Const [bxm] As String = NameOf([bxm])
    Public Const [bxn] As String = NameOf([bxn])
    Public Shared Function [bxo]() As String
        Return NameOf([bxo])
    End Function
    Public Const [bxp] As String = NameOf([bxp])
    Public Shared Function [bxq]() As String
        Return NameOf([bxq])
    End Function
    Public Const [bxr] As String = NameOf([bxr])
    Public Const [bxs] As String = NameOf([bxs])
    Public Const [bxt] As String = NameOf([bxt])
    Public Const [bxu] As String = NameOf([bxu])
    Public Const [bxv] As String = NameOf([bxv])
    Public Const [bxw] As String = NameOf([bxw])
    Public Const [bxx] As String = NameOf([bxx])
    Public Const [bxy] As String = NameOf([bxy])
    Public Const [bxz] As String = NameOf([bxz])
    Public Const [bya] As String = NameOf([bya])
    Public Const [byb] As String = NameOf([byb])
    Public Const [byc] As String = NameOf([byc])
    Public Const [byd] As String = NameOf([byd])
    Public Const [bye] As String = NameOf([bye])
    Public Const [byf] As String = NameOf([byf])
    Public Const [byg] As String = NameOf([byg])
    Public Const [byh] As String = NameOf([byh])
    Public Const [byi] As String = NameOf([byi])
    Public Const [byj] As String = NameOf([byj])
    Public Const [byk] As String = NameOf([byk])
    Public Const [ekh] As String = NameOf([ekh])
    Public Const [ekj] As String = NameOf([ekj])
    Public Const [κ] As String = NameOf([κ])
End Class

' The web of a remote list (the list's parent web), as the page hands it to the metadata dialog.
Friend Module DestinationSiteListMembers

    <System.Runtime.CompilerServices.Extension()>
    Public Function GetWeb(ByVal list As RemoteListItem) As SPWeb
        Return list.List.ParentWeb
    End Function

End Module
