Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports Microsoft.SharePoint.Client.StandIn
Imports Newtonsoft.Json.Linq
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.SPListX.Exporting.Model

' Job 5, the items editor (015 ItemImport.ItemImportForm) as the export-items pages open it: the task and the connected
' source web set, then ShowDialog. Shown loads the source site's tree; the user picks a document in the list beside it
' and presses Add, which puts it into the task's items to export with the export folder; OK keeps the rows, Cancel
' drops them. The site is on the SharePoint stand-in (127.0.0.1, a free port).
Public Class ItemImportTests
    Implements IDisposable

    Private ReadOnly _root As String = Path.Combine(Path.GetTempPath(), "ListExporterUI.Tests", "items-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _siteUrl As String
    Private ReadOnly _server As SharePointServer.StandInServer

    Public Sub New()
        Environment.SetEnvironmentVariable("SP_STANDIN_ROOT", Path.Combine(_root, "store"))
        Directory.CreateDirectory(Path.Combine(_root, "log"))
        Pelvera.Windows.Application.Logging.ErrorLog.CreateErrorLogWriter(Pelvera.Windows.Application.Logging.LogFileType.Text).ErrorLogPath = Path.Combine(_root, "log")
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        _siteUrl = "http://127.0.0.1:" & port & "/sites/source"
        _server = New SharePointServer.StandInServer(New SharePointServer.ServerOptions With {.Port = port, .Root = Path.Combine(_root, "store"), .Version = "14.0.0.7015"})
        SiteStore.CreateList(SiteStore.EnsureWeb(_siteUrl, "Source", "TEST\admin"), "Contracts", 101)
        File.WriteAllText(Path.Combine(SiteStore.HostFolder("127.0.0.1"), SharePointServer.Authenticator.AccountsFile),
            New JArray(New JObject(New JProperty("LoginName", "TEST\admin"), New JProperty("Password", "admin-pw"), New JProperty("Provider", "windows"))).ToString())
        Using context As New Microsoft.SharePoint.Client.ClientContext(_siteUrl)
            context.Web.GetFolderByServerRelativeUrl("/sites/source/Contracts").Files.Add(New Microsoft.SharePoint.Client.FileCreationInformation With {.Url = "budget.txt", .Content = Text.Encoding.UTF8.GetBytes("budget"), .Overwrite = True})
            context.ExecuteQuery()
        End Using
        _server.Start()
    End Sub

    ''' <summary>
    ''' The web as a site page leaves it once 032's request-parity check has let the request manager through (the test
    ''' begins behind that check): the plain constructor, Windows credentials, its protocol managers.
    ''' </summary>
    Private Shared Function ConnectWeb(ByVal url As String) As SPWeb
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

    Private Shared Function WaitFor(ByVal condition As Func(Of Boolean)) As Boolean
        Dim until As DateTime = DateTime.Now.AddSeconds(20)
        While Not condition() AndAlso DateTime.Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Return condition()
    End Function

    Private Shared Function FindNode(ByVal nodes As TreeNodeCollection, ByVal text As String) As TreeNode
        For Each node As TreeNode In nodes
            If node.Text = text Then Return node
            Dim found As TreeNode = FindNode(node.Nodes, text)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' One visit of the editor: the user picks the library's document in the list beside the source site's tree,
    ''' presses Add and closes the editor with the given button. Returns the dialog result, the export folder the
    ''' editor showed and the title of the document.
    ''' </summary>
    Private Function AddDocumentThenClose(ByVal editor As ItemImport.ItemImportForm, ByVal closeButton As Button, ByRef exportFolder As String, ByRef documentTitle As String) As DialogResult
        Return AddDocumentThenClose(editor, closeButton, exportFolder, documentTitle, Function() editor.ShowDialog())
    End Function

    ''' <summary>The same visit, the editor opened by the given call (windows open before it stay open).</summary>
    Private Function AddDocumentThenClose(ByVal editor As ItemImport.ItemImportForm, ByVal closeButton As Button, ByRef exportFolder As String, ByRef documentTitle As String, ByVal open As Func(Of DialogResult)) As DialogResult
        Dim openBefore As List(Of Form) = Application.OpenForms.Cast(Of Form)().ToList()
        Dim task As TaskSettings = editor.TaskSettings
        Dim rowsBefore As Integer = task.ExportItems.ContentTable.Rows.Count
        Dim failure As Exception = Nothing
        Dim folder As String = Nothing
        Dim title As String = Nothing
        ' The editor's own Shown handler (tree, destination folder) runs before this one.
        Dim shown As Boolean = False
        Dim onShown As EventHandler = Sub(sender, e) shown = True
        AddHandler editor.Shown, onShown
        Dim user As New Timer With {.Interval = 200}
        Dim until As DateTime = DateTime.Now.AddSeconds(60)
        AddHandler user.Tick, Sub()
                                  ' The user waits until the editor is shown, alone (its status dialogs closed), with the site's library.
                                  If DateTime.Now < until AndAlso (Not shown OrElse Application.OpenForms.Count > openBefore.Count + 1 OrElse FindNode(editor.SourceTreeView.Nodes, "Contracts") Is Nothing) Then Return
                                  user.Stop()
                                  Try
                                      editor.SourceTreeView.SelectedNode = FindNode(editor.SourceTreeView.Nodes, "Contracts")
                                      Dim isDocument As Func(Of ListViewItem, Boolean) = Function(i) DirectCast(i.Tag, Pelvera.SharePoint.Remoting.UI.SPTreeNode).AbsoluteUrl = _siteUrl & "/Contracts/budget.txt"
                                      Assert.True(WaitFor(Function() Application.OpenForms.Count = openBefore.Count + 1 AndAlso editor.SourceListView.Items.Cast(Of ListViewItem)().Any(isDocument)))
                                      Dim document As ListViewItem = editor.SourceListView.Items.Cast(Of ListViewItem)().First(isDocument)
                                      title = document.Text
                                      ' The user clicks into the list (its focus tells the editor to add the list's selection).
                                      editor.SourceListView.Focus()
                                      document.Selected = True
                                      folder = editor.DestinationURLTextBox.Text
                                      editor.Add_Button.PerformClick()
                                      Assert.Equal(rowsBefore + 1, task.ExportItems.ContentTable.Rows.Count)
                                      ' The grid shows the added row before the user closes the editor.
                                      Assert.True(WaitFor(Function() Application.OpenForms.Count = openBefore.Count + 1 AndAlso editor.ItemsToImportGrid.Rows.Count = rowsBefore + 1))
                                      closeButton.PerformClick()
                                  Catch ex As Exception
                                      failure = ex
                                  Finally
                                      If failure IsNot Nothing Then editor.DialogResult = DialogResult.Cancel
                                  End Try
                              End Sub
        user.Start()
        ' A message box (a refused check, a fault shown by a window's thread-exception handler) is noted and closed, so that the test ends.
        Dim unexpected As New List(Of String)
        Dim watchdog As New Timer With {.Interval = 500}
        AddHandler watchdog.Tick, Sub()
                                      For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                          If f IsNot editor AndAlso Not openBefore.Contains(f) AndAlso Not f.GetType().Name.Contains("StatusDialog") Then
                                              unexpected.Add(f.Text)
                                              f.Close()
                                          End If
                                      Next
                                  End Sub
        watchdog.Start()
        Dim faults As New List(Of String)
        Dim onFault As Threading.ThreadExceptionEventHandler = Sub(sender, e) faults.Add(e.Exception.ToString())
        AddHandler Application.ThreadException, onFault
        Dim result As DialogResult
        Try
            result = open()
            ' The window's queue is emptied (its last paints) before the test goes on.
            Application.DoEvents()
        Finally
            RemoveHandler Application.ThreadException, onFault
            RemoveHandler editor.Shown, onShown
            user.Dispose()
            watchdog.Dispose()
        End Try
        Assert.Null(failure)
        Assert.True(faults.Count = 0, String.Join(Environment.NewLine, faults))
        Assert.Empty(unexpected)
        exportFolder = folder
        documentTitle = title
        Return result
    End Function

    ''' <summary>
    ''' The editor as the export-items page opens it (one editor for the page's life, the task and the connected source
    ''' web handed in): a visit closed with Cancel drops the document it added; the next, closed with OK, keeps it in
    ''' the task's items with the export folder and the document's title.
    ''' </summary>
    <Fact>
    Public Sub AddPutsThePickedDocumentIntoTheTasksItemsOkKeepsItCancelDropsIt()
        ' A task of the engine's items-list mode (013's hidden-table name, read through its own table): only that mode
        ' keys the items table by item and location. The wizard's task types are placeholders (README).
        Dim task As New TaskSettings()
        task.SetExportMode(CStr(GetType(TaskSettings).Assembly.GetType("ListExport.StringTable").GetMethod("ReadStringAt2820Len8", BindingFlags.Static Or BindingFlags.NonPublic).Invoke(Nothing, Nothing)))
        task.SourceSite.URL = _siteUrl
        Dim web As SPWeb = ConnectWeb(_siteUrl)
        Dim exportFolder As String = Nothing
        Dim documentTitle As String = Nothing

        Using editor As New ItemImport.ItemImportForm()
            editor.TaskSettings = task
            editor.SourceWeb = web
            editor.IsDirty = True
            ' The connection the editor's Go button makes (a request manager behind the parity check), from an earlier visit.
            editor.SourceTreeView.SetRequestManager(web.RequestManager)

            Assert.Equal(DialogResult.Cancel, AddDocumentThenClose(editor, editor.Cancel_Button, exportFolder, documentTitle))
            Assert.Empty(task.ExportItems.ContentTable.Rows)

            ' The page opens the same editor again (its tree as the first visit left it).
            Assert.Equal(DialogResult.OK, AddDocumentThenClose(editor, editor.OK_Button, exportFolder, documentTitle))
        End Using

        ' The task's items: index, item address, export folder, title, folder traversal, …, node type, remarks.
        Dim row As Data.DataRow = Assert.Single(task.ExportItems.ContentTable.Rows.Cast(Of Data.DataRow)())
        Assert.Equal(_siteUrl & "/Contracts/budget.txt", row(1))
        Assert.Equal(exportFolder, row(2))
        Assert.Equal(documentTitle, row(3))
        Assert.Equal(Data.DataRowState.Unchanged, row.RowState)
    End Sub

    Private Shared Function Member(ByVal owner As Object, ByVal name As String) As Object
        Const flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public
        Dim field As FieldInfo = owner.GetType().GetField(name, flags)
        Return If(field IsNot Nothing, field.GetValue(owner), owner.GetType().GetProperty(name, flags).GetValue(owner))
    End Function

    ''' <summary>
    ''' Job 1 with its items, as a new user makes a list export in 008's windows (New → 015's wizard, ExportTaskView):
    ''' metadata only, the site (its check begins behind 032's request-parity check: the page as a passed check leaves
    ''' it, with the connected web), the items step (Add/Edit → the items editor → the library's document → OK), every
    ''' other step as it opens (the folder step with its own default naming), the task's name, Finish. The saved task
    ''' carries the site, the engine's items-list mode and its items file with the document.
    ''' </summary>
    <Fact>
    Public Sub NewTaskThroughTheWizardToFinishWithItsItems()
        Dim taskName As String = "u15-wizard-" & Guid.NewGuid().ToString("N")
        Dim web As SPWeb = ConnectWeb(_siteUrl)
        Dim pages As New List(Of String)
        Dim closedWith As DialogResult = DialogResult.None
        Dim failure As Exception = Nothing
        Dim exportFolder As String = Nothing
        Dim documentTitle As String = Nothing
        Using timer As New Timer With {.Interval = 100}
            AddHandler timer.Tick, Sub()
                                       Dim wizard As TaskWizard.TaskWizardForm = Application.OpenForms.OfType(Of TaskWizard.TaskWizardForm)().FirstOrDefault()
                                       If wizard Is Nothing OrElse Not wizard.Visible OrElse Application.OpenForms.Count > 1 Then Return
                                       Dim page As Control = TaskWizardSaveTests.PageShownIn(wizard)
                                       If pages.Count = 0 Then AddHandler wizard.FormClosed, Sub() closedWith = wizard.DialogResult
                                       If pages.Count > 0 AndAlso pages(pages.Count - 1) = page.GetType().Name OrElse failure IsNot Nothing Then
                                           ' A page that Next did not leave: the walk ends here.
                                           timer.Stop()
                                           wizard.DialogResult = DialogResult.Abort
                                           Return
                                       End If
                                       pages.Add(page.GetType().Name)
                                       timer.Stop()
                                       Try
                                           If TypeOf page Is App.Export.Forms.ExportOptionsPage3 Then
                                               DirectCast(page, App.Export.Forms.ExportOptionsPage3).ExportMetadataOnlyOption.Checked = True
                                           ElseIf TypeOf page Is App.Export.Forms.SiteConnectionPage Then
                                               DirectCast(Member(page, "URLTextBox"), TextBox).Text = _siteUrl
                                               DirectCast(page, App.Export.Forms.SiteConnectionPage).ProfileList.Text = "TEST\admin"
                                               DirectCast(Member(page, "PasswordTextBox"), TextBox).Text = "admin-pw"
                                               DirectCast(Member(page, "URLTextBox"), TextBox).Tag = _siteUrl
                                               page.GetType().GetField("webContext", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(page, web)
                                           ElseIf TypeOf page Is App.Export.Forms.ExportItemsPage Then
                                               Dim itemsPage As App.Export.Forms.ExportItemsPage = DirectCast(page, App.Export.Forms.ExportItemsPage)
                                               Dim editor As ItemImport.ItemImportForm = DirectCast(Member(page, "taskEditor"), ItemImport.ItemImportForm)
                                               editor.TaskSettings = DirectCast(itemsPage.Navigator, ActivityReports.ExportNavigator).TaskSettings
                                               ' The connection the editor's Go button makes (behind the parity check).
                                               editor.SourceTreeView.SetRequestManager(web.RequestManager)
                                               Assert.Equal(DialogResult.OK, AddDocumentThenClose(editor, editor.OK_Button, exportFolder, documentTitle,
                                                   Function()
                                                       itemsPage.AddEdit_Button.PerformClick()
                                                       Return editor.DialogResult
                                                   End Function))
                                               Assert.Equal(1, DirectCast(Member(page, "ItemsDataGridView"), DataGridView).Rows.Count)
                                           ElseIf TypeOf page Is App.Export.Forms.ScheduleSettingsPage Then
                                               DirectCast(page, App.Export.Forms.ScheduleSettingsPage).txtExportTaskName.Text = taskName
                                           End If
                                       Catch ex As Exception
                                           failure = ex
                                       End Try
                                       Dim buttonName As String = If(TypeOf page Is App.Export.Forms.ScheduleSettingsPage, App.Strings.StringTable.EncodedText34(), App.Strings.StringTable.DecodeAt25680Len20())
                                       Dim button As Button = DirectCast(wizard.Controls.Find(buttonName, True)(0), Button)
                                       wizard.BeginInvoke(New MethodInvoker(Sub() button.PerformClick()))
                                       timer.Start()
                                   End Sub
            timer.Start()
            App.TaskWizardCommand.Create(String.Empty, String.Empty).ShowWizard()
        End Using
        Dim saved As TaskSettings = TaskSettings.CreateInstance(taskName, String.Empty)
        Try
            Assert.Null(failure)
            Assert.True(closedWith = DialogResult.OK, String.Join(" > ", pages))
            Assert.Equal({"ExportOptionsPage3", "SiteConnectionPage", "ExportItemsPage", "ExportOptionsPage4", "ExportFolderSettingsPage",
                          "PermissionOptionsPage", "VersionOptionsPage", "MetadataOptionsPage", "ScheduleSettingsPage"}, pages)
            Assert.Equal(_siteUrl, saved.SourceSite.URL)
            Assert.Equal(App.Strings.StringTable.ExportTaskViewType(), saved.GetExportMode())
            ' The items file beside the settings: its header and the document's line (013 ItemSource.WriteCsvFile; the line's
            ' format is a hidden 013 string, so the values are not shown here).
            Assert.Equal(2, File.ReadAllLines(saved.GetItemsFilePath()).Length)
        Finally
            If Directory.Exists(Path.GetDirectoryName(Pelvera.SPListX.TaskBase.BuildSettingsPath(taskName))) Then Directory.Delete(Path.GetDirectoryName(Pelvera.SPListX.TaskBase.BuildSettingsPath(taskName)), True)
        End Try
    End Sub

    ''' <summary>
    ''' The items editor's list of a site list (the tree's folder pass and, on a 2007 or later site, its files pass):
    ''' a list of 3 items shows 3 rows, each item once.
    ''' </summary>
    <Fact>
    Public Sub SelectingAListShowsEachOfItsItemsOnce()
        Using context As New Microsoft.SharePoint.Client.ClientContext(_siteUrl)
            SiteStore.CreateList(SiteStore.EnsureWeb(_siteUrl, "Source", "TEST\admin"), "Tasks", 100).Save()
            For Each title As String In {"One", "Two", "Three"}
                Dim item As Microsoft.SharePoint.Client.ListItem = context.Web.Lists.GetByTitle("Tasks").AddItem(New Microsoft.SharePoint.Client.ListItemCreationInformation())
                item("Title") = title
                item.Update()
            Next
            context.ExecuteQuery()
        End Using
        Dim task As New TaskSettings()
        task.SourceSite.URL = _siteUrl
        Dim web As SPWeb = ConnectWeb(_siteUrl)
        Dim rows As New List(Of String)
        Using editor As New ItemImport.ItemImportForm(), user As New Timer With {.Interval = 200}
            editor.TaskSettings = task
            editor.SourceWeb = web
            editor.SourceTreeView.SetRequestManager(web.RequestManager)
            Dim until As DateTime = DateTime.Now.AddSeconds(60)
            AddHandler user.Tick, Sub()
                                      If DateTime.Now < until AndAlso (Not editor.Visible OrElse Application.OpenForms.Count > 1 OrElse FindNode(editor.SourceTreeView.Nodes, "Tasks") Is Nothing) Then Return
                                      user.Stop()
                                      Try
                                          editor.SourceTreeView.SelectedNode = FindNode(editor.SourceTreeView.Nodes, "Tasks")
                                          ' The user waits until the status dialog of the list's load has closed.
                                          WaitFor(Function() Application.OpenForms.Count = 1 AndAlso editor.SourceListView.Items.Count >= 3)
                                          rows.AddRange(editor.SourceListView.Items.Cast(Of ListViewItem)().Select(Function(i) DirectCast(i.Tag, Pelvera.SharePoint.Remoting.UI.SPTreeNode).AbsoluteUrl))
                                      Finally
                                          editor.Cancel_Button.PerformClick()
                                      End Try
                                  End Sub
            user.Start()
            editor.ShowDialog()
        End Using
        Assert.Equal(3, rows.Count)
        Assert.Equal(3, rows.Distinct().Count())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _server.Dispose()
        Pelvera.Windows.Application.Logging.ErrorLog.CloseErrorLogWriter(Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter)
        Environment.SetEnvironmentVariable("SP_STANDIN_ROOT", Nothing)
        Try
            Directory.Delete(_root, True)
        Catch ex As IOException
        End Try
    End Sub

End Class
