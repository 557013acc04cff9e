Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Windows.Forms
Imports Microsoft.SharePoint.Client.StandIn
Imports Newtonsoft.Json.Linq
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.XPlica.UIManagement

' Job 5 of the migrator UI (039): picking the source and destination content of a task, from the start
' (starts/ListUpdater, "migrate <task> <type>", behind its licence check) through the task wizard's items page
' (ItemsExportView) and its link to the item selection dialog (Dialogs.SelectItemsDialog). The two sites are on the
' SharePoint stand-in (127.0.0.1, a free port); the program data root is a folder of this test's own.
Public Class ContentPickingTests
    Implements IDisposable

    Private ReadOnly _root As String = Path.Combine(Path.GetTempPath(), "MigratorUI.Tests", "pick-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _sourceUrl As String
    Private ReadOnly _destinationUrl As String
    Private ReadOnly _server As SharePointServer.StandInServer

    Public Sub New()
        Directory.CreateDirectory(Path.Combine(_root, "log"))
        Environment.SetEnvironmentVariable("SP_STANDIN_ROOT", Path.Combine(_root, "store"))
        Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", Path.Combine(_root, "data"))
        Environment.SetEnvironmentVariable("PELVERA_SCHEDULER_STORE", Path.Combine(_root, "data"))
        Pelvera.Windows.Application.Logging.ErrorLog.CreateErrorLogWriter(Pelvera.Windows.Application.Logging.LogFileType.Text).ErrorLogPath = Path.Combine(_root, "log")
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        _sourceUrl = "http://127.0.0.1:" & port & "/sites/source"
        _destinationUrl = "http://127.0.0.1:" & port & "/sites/target"
        _server = New SharePointServer.StandInServer(New SharePointServer.ServerOptions With {.Port = port, .Root = Path.Combine(_root, "store"), .Version = "14.0.0.7015"})
        SiteStore.CreateList(SiteStore.EnsureWeb(_sourceUrl, "Source", "TEST\admin"), "Contracts", 101)
        SiteStore.CreateList(SiteStore.EnsureWeb(_destinationUrl, "Target", "TEST\admin"), "Archive", 101)
        File.WriteAllText(Path.Combine(SiteStore.HostFolder("127.0.0.1"), SharePointServer.Authenticator.AccountsFile),
            New JArray(New JObject(New JProperty("LoginName", "TEST\admin"), New JProperty("Password", "admin-pw"), New JProperty("Provider", "windows"))).ToString())
        _server.Start()
    End Sub

    ''' <summary>
    ''' A web as the wizard's credential page leaves it once 032's request-parity check has let the request manager
    ''' through (the test begins behind that check): the plain constructor, Windows credentials, its protocol managers.
    ''' </summary>
    Friend Shared Function ConnectWeb(ByVal url As String) As SPWeb
        Const flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.IgnoreCase
        Dim manager As HttpRequestManager = CType(Activator.CreateInstance(GetType(HttpRequestManager), True), HttpRequestManager)
        Dim setField = Sub(name As String, value As Object) GetType(HttpRequestManager).GetField(name, flags).SetValue(manager, value)
        setField("_credentials", New NetworkCredential("admin", "admin-pw", "TEST"))
        setField("_provider", StsProvider.Default)
        setField("_authenticationMode", Pelvera.SharePoint.Remoting.AuthenticationManagement.AuthenticationMode.Windows)
        For Each kind As Type In New Type() {GetType(SoapRequestManager), GetType(RestRequestManager), GetType(CSOMRequestManager), GetType(RpcRequestManager)}
            setField("_remoteManager" & kind.Name.Replace("RequestManager", ""), Activator.CreateInstance(kind, flags, Nothing, New Object() {manager}, Nothing))
        Next
        Return manager.Connect(url)
    End Function

    Friend Shared Function WaitFor(ByVal condition As Func(Of Boolean)) As Boolean
        Dim until As DateTime = DateTime.Now.AddSeconds(20)
        While Not condition() AndAlso DateTime.Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Return condition()
    End Function

    Friend Shared Function NodeTexts(ByVal nodes As TreeNodeCollection) As List(Of String)
        Dim texts As New List(Of String)
        For Each node As TreeNode In nodes
            texts.Add(node.Text)
            texts.AddRange(NodeTexts(node.Nodes))
        Next
        Return texts
    End Function

    ' What the user saw in the item selection dialog.
    Private ReadOnly _sourceNodes As New List(Of String)
    Private ReadOnly _destinationNodes As New List(Of String)
    Private _dialogResult As DialogResult = DialogResult.None
    Private _failure As Exception
    Private _itemsLeft As Integer = -1

    ''' <summary>
    ''' Works the modal item selection dialog once it is open (from a timer of the same message loop): Shown loads the
    ''' source tree, then the destination tree, each under a status dialog; then the user opens each site's node, and OK
    ''' (or, with closeBox, adds an item to the task and closes the window by its close box).
    ''' </summary>
    Private Function SelectionDialogUser(Optional ByVal closeBox As Boolean = False) As Timer
        Dim dialogTimer As New Timer With {.Interval = 200}
        Dim until As DateTime = DateTime.Now.AddSeconds(60)
        AddHandler dialogTimer.Tick, Sub()
                                         Dim dialog As Pelvera.XPlica.UIManagement.Dialogs.SelectItemsDialog = Application.OpenForms.OfType(Of Pelvera.XPlica.UIManagement.Dialogs.SelectItemsDialog)().FirstOrDefault()
                                         ' A dialog that never gets ready is closed, so that the test ends (and fails).
                                         If dialog IsNot Nothing AndAlso DateTime.Now > until Then dialog.DialogResult = DialogResult.Cancel
                                         If dialog Is Nothing OrElse CType(dialog.Controls.Find("DestinationTreeView", True)(0), TreeView).Nodes.Count = 0 OrElse Application.OpenForms.Count > 2 Then Return
                                         dialogTimer.Stop()
                                         Try
                                             Dim sourceTree As TreeView = CType(dialog.Controls.Find("SourceTreeView", True)(0), TreeView)
                                             Dim destinationTree As TreeView = CType(dialog.Controls.Find("DestinationTreeView", True)(0), TreeView)
                                             For Each tree As TreeView In New TreeView() {sourceTree, destinationTree}
                                                 tree.Nodes(0).Collapse()
                                                 tree.Nodes(0).Expand()
                                             Next
                                             WaitFor(Function() NodeTexts(sourceTree.Nodes).Contains("Contracts") AndAlso NodeTexts(destinationTree.Nodes).Contains("Archive"))
                                             _sourceNodes.AddRange(NodeTexts(sourceTree.Nodes))
                                             _destinationNodes.AddRange(NodeTexts(destinationTree.Nodes))
                                             If closeBox Then
                                                 Dim items As Pelvera.XPlica.Exporting.Model.ExportItemsDataFile = dialog.Tasksettings.ExportItems
                                                 items.Add(_sourceUrl & "/Contracts", _destinationUrl & "/Archive", "Contracts", _sourceUrl & "/Contracts", "File", """""", Pelvera.SharePoint.Remoting.UI.SPTreeNodeType.DocumentLibrary, False, False, False, "SelectedItems", 1, "", False, "", "", "", "", False, False, "", "", "")
                                                 dialog.Close()
                                                 _itemsLeft = items.ContentTable.Select().Length
                                             Else
                                                 DirectCast(dialog.Controls.Find("OK_Button", True)(0), Button).PerformClick()
                                             End If
                                             _dialogResult = dialog.DialogResult
                                         Catch ex As Exception
                                             _failure = ex
                                         Finally
                                             If dialog.Visible Then dialog.DialogResult = DialogResult.Cancel
                                         End Try
                                     End Sub
        Return dialogTimer
    End Function

    Private Sub AssertBothSitesContentShownAndAccepted()
        Assert.Null(_failure)
        Assert.Contains("Contracts", _sourceNodes)
        Assert.DoesNotContain("Archive", _sourceNodes)
        Assert.Contains("Archive", _destinationNodes)
        Assert.Equal(DialogResult.OK, _dialogResult)
    End Sub

    ' The items page's link opens the selection dialog on the task's two webs: its source tree shows the source site
    ' and its library, its destination tree the destination site's; OK closes it.
    <Fact>
    Public Sub ItemsPageLinkShowsTheSourceAndDestinationSitesContent()
        OpenSelectionDialog(SelectionDialogUser(), "PickJob5")

        AssertBothSitesContentShownAndAccepted()
    End Sub

    ' An item added in the selection dialog, then its window closed by the close box: the close is a cancel, and the
    ' task keeps no new item.
    <Fact>
    Public Sub SelectionDialogClosedByItsCloseBoxKeepsNoNewItem()
        OpenSelectionDialog(SelectionDialogUser(closeBox:=True), "PickJob5Close")

        Assert.Null(_failure)
        Assert.NotEqual(DialogResult.OK, _dialogResult)
        Assert.Equal(0, _itemsLeft)
    End Sub

    ''' <summary>The start, the items page of the task's wizard on the two sites, and its link (the dialog worked by dialogTimer).</summary>
    Private Sub OpenSelectionDialog(ByVal dialogTimer As Timer, ByVal task As String)
        Dim wizardTimer As New Timer With {.Interval = 200}
        AddHandler wizardTimer.Tick, Sub()
                                         wizardTimer.Stop()
                                         Dim wizard As Wizards.LibraryTaskWizard = Application.OpenForms.OfType(Of Wizards.LibraryTaskWizard)().Single()
                                         Try
                                             Dim navigator As Wizards.Navigators.DefaultTaskNavigator = CType(wizard.Navigator, Wizards.Navigators.DefaultTaskNavigator)
                                             Dim context As ITaskContext = navigator
                                             context.TaskSettings.SourceSite.URL = _sourceUrl
                                             context.TaskSettings.DestinationSite.URL = _destinationUrl
                                             navigator.SourceWeb = ConnectWeb(_sourceUrl)
                                             navigator.DestinationWeb = ConnectWeb(_destinationUrl)
                                             context.ActivateView("ItemsExportViewName")
                                             Dim link As LinkLabel = CType(wizard.Controls.Find("LinkLabel1", True)(0), LinkLabel)
                                             dialogTimer.Start()
                                             GetType(LinkLabel).GetMethod("OnLinkClicked", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(link, New Object() {New LinkLabelLinkClickedEventArgs(link.Links(0))})
                                         Catch ex As Exception
                                             _failure = If(_failure, ex)
                                         Finally
                                             wizard.DialogResult = DialogResult.Abort
                                         End Try
                                     End Sub
        wizardTimer.Start()
        ListUpdater.Startup.Run({"migrate", task, "Default"})
        wizardTimer.Dispose()
        dialogTimer.Dispose()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _server.Dispose()
        Pelvera.Windows.Application.Logging.ErrorLog.CloseErrorLogWriter(Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter)
        For Each variable As String In New String() {"SP_STANDIN_ROOT", "PELVERA_DATA_ROOT", "PELVERA_SCHEDULER_STORE"}
            Environment.SetEnvironmentVariable(variable, Nothing)
        Next
        Try
            Directory.Delete(_root, True)
        Catch ex As IOException
        End Try
    End Sub

End Class
