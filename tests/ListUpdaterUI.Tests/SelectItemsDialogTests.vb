Imports System.Net
Imports System.Net.Sockets
Imports Microsoft.SharePoint.Client.StandIn
Imports Newtonsoft.Json.Linq
Imports Pelvera.Dockit.AllList.Updating.Model
Imports Pelvera.Windows.Application.Logging
Imports SelectItemsDialog = Pelvera.Dockit.AllList.UIManagement.Dialogs.SelectItemsDialog

''' <summary>
''' Job 2, picking the items of a quick update task in 022's item picker (Dialogs/SelectItemsDialog) on a site of the
''' SharePoint stand-in (127.0.0.1, a free port): a library with two files and a folder holding a file, a list of three
''' items. The web is 032's connection, as the quick wizard's items page hands it on.
''' </summary>
Public Class SelectItemsDialogTests
    Implements IDisposable

    Private ReadOnly _root As String = Path.Combine(Path.GetTempPath(), "select-items-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _siteUrl As String
    Private ReadOnly _server As SharePointServer.StandInServer

    Public Sub New()
        Directory.CreateDirectory(Path.Combine(_root, "log"))
        Environment.SetEnvironmentVariable("SP_STANDIN_ROOT", Path.Combine(_root, "store"))
        Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", _root)
        ErrorLog.CreateErrorLogWriter(LogFileType.Text).ErrorLogPath = Path.Combine(_root, "log")
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        _siteUrl = "http://127.0.0.1:" & port & "/sites/updater"
        _server = New SharePointServer.StandInServer(New SharePointServer.ServerOptions With {.Port = port, .Root = Path.Combine(_root, "store"), .Version = "14.0.0.7015"})
        Dim web As StoreWeb = SiteStore.EnsureWeb(_siteUrl, "Updater", "TEST\admin")
        ' Each item as SharePoint keeps it: created and last modified by the site's owner.
        Dim owner As JObject = web.Site.UserByLogin("TEST\admin")
        Dim user As New JObject(New JProperty("LookupId", owner("Id")), New JProperty("LookupValue", owner("Title")))
        Dim addItem = Function(list As StoreList, kind As Integer, url As String) As JObject
                          Dim values As JObject = CType(list.NewItem(kind, list.RootUrl & url)("Values"), JObject)
                          values("Author") = user.DeepClone()
                          values("Editor") = user.DeepClone()
                          Return values
                      End Function
        Dim library As StoreList = SiteStore.CreateList(web, "Shared Documents", 101)
        addItem(library, 1, "/Reports")
        For Each file As String In {"/a.txt", "/b.txt", "/Reports/r.txt"}
            addItem(library, 0, file)
        Next
        library.Save()
        Dim projects As StoreList = SiteStore.CreateList(web, "Projects", 100)
        For n As Integer = 1 To 3
            addItem(projects, 0, "/" & n & "_.000")("Title") = "Project " & n
        Next
        projects.Save()
        System.IO.File.WriteAllText(Path.Combine(SiteStore.HostFolder("127.0.0.1"), SharePointServer.Authenticator.AccountsFile), _
            New JArray(New JObject(New JProperty("LoginName", "TEST\admin"), New JProperty("Password", "admin-pw"), New JProperty("Provider", "windows"))).ToString())
        _server.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _server.Dispose()
        ErrorLog.CloseErrorLogWriter(ErrorLog.ActiveErrorLogWriter)
        ErrorLog.ActiveErrorLogWriter = Nothing
        Environment.SetEnvironmentVariable("SP_STANDIN_ROOT", Nothing)
        Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", Nothing)
        Try
            Directory.Delete(_root, True)
        Catch ex As IOException
        End Try
    End Sub

    Private Shared Sub WaitFor(ByVal condition As Func(Of Boolean))
        Dim until As DateTime = DateTime.Now.AddSeconds(20)
        While Not condition() AndAlso DateTime.Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
    End Sub

    Private Shared Function Names(ByVal view As ListView) As String
        Return String.Join(",", view.Items.Cast(Of ListViewItem)().Select(Function(item) item.Text).Distinct().OrderBy(Function(text) text))
    End Function

    ''' <summary>
    ''' The list menu opens a list in the tree (its views in the view menus); a folder chosen in the tree fills the folder
    ''' box and enables Up, which goes back to the list; folders only leaves the files out; Explore opens the folder typed as
    ''' the tree writes it; the connected site opens the web.
    ''' </summary>
    <Fact>
    Public Sub ListMenuTreeExploreAndOptionsBrowseTheSite()
        Dim task As TaskSettings = TaskSettings.CreateInstance("", "AllListUpdatingTask")
        task.TaskName = "PickItems"
        task.DestinationSite.URL = _siteUrl
        Dim seen As New List(Of String)
        Using dialog As New SelectItemsDialog()
            dialog.Tasksettings = task
            dialog.SourceWeb = UpdaterOtherVersionTests.ConnectWeb(_siteUrl)
            dialog.Show()
            WaitFor(Function() dialog.ListDropDownMenuButton.DropDownItems.Count > 0)
            seen.Add(String.Join(",", dialog.ListDropDownMenuButton.DropDownItems.Cast(Of ToolStripItem)().Select(Function(item) item.Text).OrderBy(Function(text) text)))

            dialog.ListDropDownMenuButton.DropDownItems.Cast(Of ToolStripItem)().Single(Function(item) item.Text = "Shared Documents").PerformClick()
            WaitFor(Function() dialog.SourceTreeView.Nodes.Count > 0)
            seen.Add(dialog.ListDropDownMenuButton.Text & "|" & dialog.SourceTreeView.Nodes(0).Text & "|" & task.DestinationSite.TargetLibraryUrl)

            Dim library As TreeNode = dialog.SourceTreeView.Nodes(0)
            dialog.SourceTreeView.SelectedNode = library
            WaitFor(Function() Names(dialog.SourceListView) = "a.txt,b.txt,Reports")
            seen.Add(Names(dialog.SourceListView) & "|" & dialog.UpToolStripButton.Enabled & "|" & (dialog.SourceViewList.Items.Count > 0) & "|" & (dialog.DestinationViewList.Items.Count > 0))
            Dim reports As TreeNode = library.Nodes.Cast(Of TreeNode)().Single(Function(node) node.Text = "Reports")
            dialog.SourceTreeView.SelectedNode = reports
            WaitFor(Function() Names(dialog.SourceListView) = "r.txt")
            seen.Add(dialog.FolderUrlTextBox.Text & "|" & Names(dialog.SourceListView) & "|" & dialog.UpToolStripButton.Enabled)

            dialog.UpToolStripButton.PerformClick()
            seen.Add(dialog.SourceTreeView.SelectedNode.Text & "|" & dialog.UpToolStripButton.Enabled)
            dialog.SourceFoldersOnlyOption.PerformClick()
            WaitFor(Function() Names(dialog.SourceListView) = "Reports")
            seen.Add(Names(dialog.SourceListView))
            dialog.SourceFoldersAndFilesOption.PerformClick()

            dialog.FolderUrlTextBox.Text = "\Reports"
            dialog.ExploreButton.PerformClick()
            WaitFor(Function() dialog.SourceTreeView.Nodes.Count > 0 AndAlso dialog.SourceTreeView.Nodes(0).Text = "Reports")
            seen.Add(dialog.SourceTreeView.Nodes(0).Text)

            dialog.ConnectedSiteToolStripMenuItem.PerformClick()
            WaitFor(Function() dialog.SourceTreeView.Nodes.Count > 0 AndAlso dialog.SourceTreeView.Nodes(0).Text = "Updater")
            seen.Add(dialog.SourceTreeView.Nodes(0).Text)
            dialog.Close()
        End Using
        Assert.Equal({"Projects,Shared Documents",
                      "Shared Documents|Shared Documents|" & _siteUrl & "/Shared Documents",
                      "a.txt,b.txt,Reports|False|True|True",
                      "\Reports|r.txt|True",
                      "Shared Documents|False",
                      "Reports",
                      "Reports",
                      "Updater"}, seen)
    End Sub

    ''' <summary>
    ''' Three items to update (put into the task's item table as 023's UpdateItemsDataFile.Add puts them: Add itself needs
    ''' the primary key that a hidden task type decides, README); the four Move buttons (Top, Up, Down, Last) follow the
    ''' update grid's selected row: the first row can go down only, the last up only, a middle row both ways. (The designer
    ''' keeps their panel hidden, README: the state is read from the buttons.)
    ''' </summary>
    <Fact>
    Public Sub MoveButtonsFollowTheSelectedRowOfTheUpdateGrid()
        Dim task As TaskSettings = TaskSettings.CreateInstance("", "AllListUpdatingTask")
        task.TaskName = "PickItems"
        task.DestinationSite.URL = _siteUrl
        For n As Integer = 1 To 3
            task.UpdateItems.ContentTable.Rows.Add(n, _siteUrl & "/Shared Documents/" & n & ".txt", n & ".txt", "Update")
        Next
        Dim seen As New List(Of String)
        Using dialog As New SelectItemsDialog()
            dialog.Tasksettings = task
            dialog.Show()
            Dim grid As DataGridView = dialog.UpdateItemsGrid
            WaitFor(Function() grid.Rows.Count = 3)
            Dim moves As Func(Of String) = Function() If(grid.CurrentRow Is Nothing, -1, grid.CurrentRow.Index) & ":" & String.Join(",", {dialog.MoveTopButton, dialog.MoveUpButton, dialog.MoveDownButton, dialog.MoveLastButton}.Select(Function(b) b.Enabled))
            ' The user clicks a row (its first cell).
            Dim click As Action(Of Integer) = Sub(index) grid.CurrentCell = grid.Rows(index).Cells.Cast(Of DataGridViewCell)().First(Function(c) c.Visible)
            click(0)
            seen.Add(moves())
            click(2)
            seen.Add(moves())
            click(1)
            seen.Add(moves())
            dialog.Close()
        End Using
        Assert.Equal({"0:False,False,True,True", "2:True,True,False,False", "1:True,True,True,True"}, seen)
    End Sub

End Class
