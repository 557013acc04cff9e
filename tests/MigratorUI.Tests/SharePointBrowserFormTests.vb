Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Windows.Forms
Imports Microsoft.SharePoint.Client.StandIn
Imports Newtonsoft.Json.Linq
Imports Pelvera.XPlica.Exporting.XPlicaListManagement15

' Job 5 of the migrator UI (039) in the publish wizard: picking content in the content browser
' (MetadataViewer.SharePointBrowserForm) from the start ("publish <task> <type>" → TaskWizardForm, navigator
' App/ExportTasks ExportTaskView) through the content page (ExportWizard.SiteSelectionPage), whose Configure button opens
' the browser on the navigator's webs. The two sites are on the SharePoint stand-in (127.0.0.1, a free port).
Public Class SharePointBrowserFormTests
    Implements IDisposable

    Private ReadOnly _root As String = Path.Combine(Path.GetTempPath(), "MigratorUI.Tests", "browse-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _sourceUrl As String
    Private ReadOnly _destinationUrl As String
    Private ReadOnly _server As SharePointServer.StandInServer
    Private _failure As Exception
    Private ReadOnly _pageRows As New List(Of String)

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

    Private Shared Function FindNode(ByVal nodes As TreeNodeCollection, ByVal text As String) As TreeNode
        For Each node As TreeNode In nodes
            If node.Text = text Then Return node
            Dim found As TreeNode = FindNode(node.Nodes, text)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Works the modal browser once its Shown has opened both sites: the user opens the source site (its list shows the
    ''' site's libraries) and picks "Contracts" there, picks "Archive" in the destination tree, adds, and closes with OK.
    ''' </summary>
    Private Function BrowserUser() As Timer
        Dim browserTimer As New Timer With {.Interval = 200}
        Dim until As DateTime = DateTime.Now.AddSeconds(60)
        AddHandler browserTimer.Tick, Sub()
                                          Dim browser As MetadataViewer.SharePointBrowserForm = Application.OpenForms.OfType(Of MetadataViewer.SharePointBrowserForm)().FirstOrDefault()
                                          If browser IsNot Nothing AndAlso DateTime.Now > until Then browser.DialogResult = DialogResult.Cancel
                                          If browser Is Nothing OrElse browser.SecondaryTree.Nodes.Count = 0 OrElse Application.OpenForms.Count > 2 Then Return
                                          browserTimer.Stop()
                                          Try
                                              For Each tree As TreeView In New TreeView() {browser.PrimaryTree, browser.SecondaryTree}
                                                  tree.Nodes(0).Collapse()
                                                  tree.Nodes(0).Expand()
                                              Next
                                              ContentPickingTests.WaitFor(Function() FindNode(browser.PrimaryTree.Nodes, "Contracts") IsNot Nothing AndAlso FindNode(browser.SecondaryTree.Nodes, "Archive") IsNot Nothing)
                                              browser.PrimaryTree.SelectedNode = browser.PrimaryTree.Nodes(0)
                                              ContentPickingTests.WaitFor(Function() browser.ContentView.Items.Cast(Of ListViewItem)().Any(Function(item) item.Text = "Contracts"))
                                              browser.ContentView.Items.Cast(Of ListViewItem)().First(Function(item) item.Text = "Contracts").Selected = True
                                              browser.SecondaryTree.SelectedNode = FindNode(browser.SecondaryTree.Nodes, "Archive")
                                              browser.LoadButton.PerformClick()
                                              browser.SecondaryButton.PerformClick()
                                          Catch ex As Exception
                                              _failure = ex
                                          Finally
                                              If browser.Visible Then browser.DialogResult = DialogResult.Cancel
                                          End Try
                                      End Sub
        Return browserTimer
    End Function

    ' The content page's Configure button opens the browser on the task's webs; the library picked on the source side
    ' and the destination library become a row of the task's items, which the page's grid shows.
    <Fact>
    Public Sub ContentPageConfigureAddsThePickedLibraryToTheTasksItems()
        Dim browserTimer As Timer = BrowserUser()
        Dim wizardTimer As New Timer With {.Interval = 200}
        AddHandler wizardTimer.Tick, Sub()
                                         wizardTimer.Stop()
                                         Dim wizard As TaskWizards.TaskWizardForm = Application.OpenForms.OfType(Of TaskWizards.TaskWizardForm)().Single()
                                         Try
                                             Dim navigator As App.ExportTasks.ExportTaskView = CType(wizard.Navigator, App.ExportTasks.ExportTaskView)
                                             navigator.TaskSettings.SourceSite.URL = _sourceUrl
                                             navigator.TaskSettings.DestinationSite.URL = _destinationUrl
                                             navigator.SourceWeb = ContentPickingTests.ConnectWeb(_sourceUrl)
                                             navigator.DestinationWeb = ContentPickingTests.ConnectWeb(_destinationUrl)
                                             CType(navigator, Pelvera.Windows.Application.UI.INavigator).ActivateView(ExportWizard.Strings2.MigrateOptionsForm())
                                             Dim page As ExportWizard.SiteSelectionPage = wizard.Controls.Find("ContainerPanel", True)(0).Controls.OfType(Of ExportWizard.SiteSelectionPage)().Single()
                                             browserTimer.Start()
                                             page.ConfigureButton.PerformClick()
                                             For Each row As DataGridViewRow In page.ContentGrid.Rows
                                                 Dim item As System.Data.DataRow = CType(row.DataBoundItem, System.Data.DataRowView).Row
                                                 _pageRows.Add(item(ExportTable.SourcePath).ToString() & " -> " & item(ExportTable.DestinationPath).ToString())
                                             Next
                                         Catch ex As Exception
                                             _failure = If(_failure, ex)
                                         Finally
                                             wizard.DialogResult = DialogResult.Abort
                                         End Try
                                     End Sub
        wizardTimer.Start()
        ListUpdater.Startup.Run({"publish", "BrowseJob5", XPlicaTaskType.ExportOperationViaCSV})
        wizardTimer.Dispose()
        browserTimer.Dispose()

        Assert.Null(_failure)
        Assert.Equal(_sourceUrl & "/Contracts -> " & _destinationUrl & "/Archive", Assert.Single(_pageRows))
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
