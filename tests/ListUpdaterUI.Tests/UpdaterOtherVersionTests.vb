Imports Pelvera.DocKIT.AllList.Updating.Model
Imports Pelvera.DocKIT.AllList
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Dockit.AllList.UIManagement
Imports Pelvera.Dockit.AllList.UIManagement.Wizards
Imports SelectItemsDialog = Pelvera.Dockit.AllList.UIManagement.Dialogs.SelectItemsDialog

''' <summary>
''' The other version's task wizard of 022 (022_Pelvera/chain) as the list updater's start opens it for its task types
''' (starts/ListUpdater/Startup.OtherVersion.vb: TaskWizard.WizardBase → TaskWizardForm2 → its navigator), behind the
''' start's licence check (Startup.Run).
''' </summary>
Public Class UpdaterOtherVersionTests

    ''' <summary>
    ''' Job 3, copy/move files into a library with metadata from a lookup file: a saved copy-and-move task opened with the
    ''' batch task type shows the update navigator's summary page, and Next goes on to the lookup page of its copy action.
    ''' </summary>
    <Fact>
    Public Sub SavedCopyAndMoveTaskOpensOnItsSummaryAndGoesOnToTheLookupPage()
        Dim pages As New List(Of String)
        Dim finishOn As Boolean = True
        InDataFolder(
            Sub()
                Dim task As TaskSettings = TaskSettings.CreateInstance("", "AllListUpdatingBatchMode")
                task.TaskName = "CopyReports"
                task.BaseActionType = BaseActionType.CopyAndMoveFolderFilesToDocLibrary
                Assert.True(task.Save(True))
            End Sub,
            {"CopyReports", "AllListUpdatingBatchMode"}, "TaskWizardForm2",
            Sub(wizard, container)
                pages.Add(container.Controls(0).GetType().Name)
                finishOn = wizard.Controls.Find("FinishButton", True).Single().Enabled
                DirectCast(wizard.Controls.Find("NextButton", True).Single(), Button).PerformClick()
                pages.Add(container.Controls.Cast(Of Control)().Single(Function(page) page.Visible).GetType().Name)
            End Sub)
        Assert.Equal({"TaskSummaryView", "MetadataLookupView"}, pages)
        Assert.False(finishOn)
    End Sub

    ''' <summary>
    ''' Job 2, a quick update of list items picked on a site: a new list item update task (its action the item update)
    ''' opens the setup navigator on its summary page, and Next goes on to the site page (SiteWizard/SiteConnectionView),
    ''' where the site and its sign-in are chosen before the items page.
    ''' </summary>
    <Fact>
    Public Sub NewListItemUpdateTaskGoesFromItsSummaryToTheSitePage()
        Dim pages As New List(Of String)
        InDataFolder(
            Sub()
            End Sub,
            {"UpdateItems", "AllListUpdatingTask", "GetUpdateListItem"}, "TaskWizardForm2",
            Sub(wizard, container)
                pages.Add(container.Controls(0).GetType().Name)
                DirectCast(wizard.Controls.Find("NextButton", True).Single(), Button).PerformClick()
                pages.Add(container.Controls.Cast(Of Control)().Single(Function(page) page.Visible).GetType().FullName)
            End Sub)
        Assert.Equal({"TaskSummaryView", "SiteWizard.SiteConnectionView"}, pages)
    End Sub

    ''' <summary>
    ''' Job 2, the items of a quick update task: the start opens the quick wizard for a saved task on a site of the
    ''' SharePoint stand-in; past the account page (another account), the items page's "add items to update" opens the item
    ''' picker (Dialogs.SelectItemsDialog) on the task's site, on its update tab only (an update task), its tree
    ''' on the task's list; cancelling it leaves the page's items as they were.
    ''' </summary>
    <Fact>
    Public Sub QuickWizardOpensTheItemPickerOnTheTasksSite()
        Dim root As String = Path.Combine(Path.GetTempPath(), "allListPick_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(root, "log"))
        Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", root)
        Environment.SetEnvironmentVariable("SP_STANDIN_ROOT", Path.Combine(root, "store"))
        ErrorLog.CreateErrorLogWriter(LogFileType.Text).ErrorLogPath = Path.Combine(root, "log")
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, Net.IPEndPoint).Port
        probe.Stop()
        Dim siteUrl As String = "http://127.0.0.1:" & port & "/sites/updater"
        Dim shown As New List(Of String)
        Dim server As New SharePointServer.StandInServer(New SharePointServer.ServerOptions With {.Port = port, .Root = Path.Combine(root, "store"), .Version = "14.0.0.7015"})
        Try
            Microsoft.SharePoint.Client.StandIn.SiteStore.CreateList(Microsoft.SharePoint.Client.StandIn.SiteStore.EnsureWeb(siteUrl, "Updater", "TEST\admin"), "Projects", 100).Save()
            File.WriteAllText(Path.Combine(Microsoft.SharePoint.Client.StandIn.SiteStore.HostFolder("127.0.0.1"), SharePointServer.Authenticator.AccountsFile),
                "[{""LoginName"":""TEST\\admin"",""Password"":""admin-pw"",""Provider"":""windows""}]")
            server.Start()

            Dim task As TaskSettings = TaskSettings.CreateInstance("", "AllListUpdatingTask")
            task.TaskName = "PickItems"
            task.TaskAction = BaseActionType.Update
            task.DestinationSite.URL = siteUrl
            task.DestinationSite.TargetLibraryUrl = siteUrl & "/Lists/Projects"
            Assert.True(task.Save(True))
            Dim web As Pelvera.SharePoint.Remoting.SPWeb = ConnectWeb(siteUrl)

            Dim state As Integer = 0
            Dim ticks As Integer = 0
            Using timer As New Timer()
                timer.Interval = 200
                AddHandler timer.Tick, Sub()
                                           Try
                                               Dim open As List(Of Form) = Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Visible).ToList()
                                               Dim picker As SelectItemsDialog = open.OfType(Of SelectItemsDialog)().FirstOrDefault()
                                               Dim wizard As Form = open.FirstOrDefault(Function(f) f.GetType().Name = "QuickUpdateTaskWizard")
                                               If state = 0 AndAlso wizard IsNot Nothing Then
                                                   state = 1
                                                   Dim account As QuickUpdateViews.UrlCredentialView = wizard.Controls.Find("ContainerPanel", True).Single().Controls.OfType(Of QuickUpdateViews.UrlCredentialView)().Single()
                                                   account.OtherAccountOption.Checked = True
                                                   account.UserNameText.Text = "admin"
                                                   account.PasswordText.Text = "admin-pw"
                                                   account.DomainText.Text = "TEST"
                                                   DirectCast(wizard.Controls.Find("NextButton", True).Single(), Button).PerformClick()
                                                   Dim items As QuickUpdateViews.UrlSelectionView = wizard.Controls.Find("ContainerPanel", True).Single().Controls.OfType(Of QuickUpdateViews.UrlSelectionView)().Single(Function(c) c.Visible)
                                                   ' Behind the connection's request-parity check (its key is a hidden string): the web that
                                                   ' "add items to update" connects, then what that button runs next. Posted, so that the
                                                   ' timer ticks on in the picker's own loop.
                                                   Const flags As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
                                                   GetType(QuickUpdateViews.UrlSelectionView).GetField("_web", flags).SetValue(items, web)
                                                   DirectCast(GetType(QuickUpdateViews.UrlSelectionView).GetField("_selectItemsDialog", flags).GetValue(items), SelectItemsDialog).IsAddItemsToUpdate = True
                                                   wizard.BeginInvoke(New MethodInvoker(Sub()
                                                                                            GetType(QuickUpdateViews.UrlSelectionView).GetMethod("ShowSelectItemsDialog", flags).Invoke(items, Nothing)
                                                                                            shown.Add("items " & items.UpdateItemsDataGridView.Rows.Count)
                                                                                            state = 3
                                                                                        End Sub))
                                               ElseIf state = 1 AndAlso picker IsNot Nothing AndAlso (picker.SourceTreeView.Nodes.Count > 0 OrElse ticks > 50) Then
                                                   state = 2
                                                   shown.Add(picker.SourceWebTextBox.Text)
                                                   shown.Add(String.Join(",", picker.DestinationTabControl.TabPages.Cast(Of TabPage)().Select(Function(tab) tab.Name)))
                                                   shown.Add(String.Join(",", picker.SourceTreeView.Nodes.Cast(Of TreeNode)().Select(Function(node) node.Text)))
                                                   picker.DialogResult = DialogResult.Cancel
                                               ElseIf state = 1 AndAlso picker IsNot Nothing Then
                                                   ticks += 1
                                               ElseIf state = 3 AndAlso wizard IsNot Nothing Then
                                                   timer.Stop()
                                                   wizard.DialogResult = DialogResult.OK
                                               End If
                                           Catch ex As Exception
                                               shown.Add(ex.Message)
                                               timer.Stop()
                                               For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                                   f.DialogResult = DialogResult.OK
                                               Next
                                           End Try
                                       End Sub
                timer.Start()
                ListUpdater.Startup.Run({"PickItems", "AllListUpdatingTask"})
                timer.Stop()
            End Using
            Assert.Equal({"/sites/updater", "UpdateItemsPage", "Projects", "items 0"}, shown)
        Finally
            server.Dispose()
            ErrorLog.CloseErrorLogWriter(ErrorLog.ActiveErrorLogWriter)
            ErrorLog.ActiveErrorLogWriter = Nothing
            Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", Nothing)
            Environment.SetEnvironmentVariable("SP_STANDIN_ROOT", Nothing)
            Try
                Directory.Delete(root, True)
            Catch
            End Try
        End Try
    End Sub

    Private Shared Function AllNodes(ByVal nodes As TreeNodeCollection) As IEnumerable(Of TreeNode)
        Return nodes.Cast(Of TreeNode)().SelectMany(Function(n) {n}.Concat(AllNodes(n.Nodes)))
    End Function

    ''' <summary>The site's web as a connection hands it on: 032's request manager (behind its request-parity check).</summary>
    Friend Shared Function ConnectWeb(ByVal siteUrl As String) As Pelvera.SharePoint.Remoting.SPWeb
        Const flags As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.IgnoreCase
        Dim managerType As Type = GetType(Pelvera.SharePoint.Remoting.RequestManagement.HttpRequestManager)
        Dim manager As Object = Activator.CreateInstance(managerType, True)
        Dim setField = Sub(name As String, value As Object) managerType.GetField(name, flags).SetValue(manager, value)
        setField("_credentials", New Net.NetworkCredential("admin", "admin-pw", "TEST"))
        setField("_provider", Pelvera.SharePoint.Remoting.RequestManagement.StsProvider.Default)
        setField("_authenticationMode", Pelvera.SharePoint.Remoting.AuthenticationManagement.AuthenticationMode.Windows)
        For Each kind As Type In {GetType(Pelvera.SharePoint.Remoting.RequestManagement.SoapRequestManager), GetType(Pelvera.SharePoint.Remoting.RequestManagement.RestRequestManager), GetType(Pelvera.SharePoint.Remoting.RequestManagement.CSOMRequestManager), GetType(Pelvera.SharePoint.Remoting.RequestManagement.RpcRequestManager)}
            setField("_remoteManager" & kind.Name.Replace("RequestManager", ""), Activator.CreateInstance(kind, flags, Nothing, New Object() {manager}, Nothing))
        Next
        Return DirectCast(manager, Pelvera.SharePoint.Remoting.RequestManagement.HttpRequestManager).Connect(siteUrl)
    End Function

    ''' <summary>
    ''' Runs the start with the arguments in a data folder of its own (prepared first); once the wizard form is shown,
    ''' hands it and its page panel to the check and closes it with OK (nothing is saved but by Finish).
    ''' </summary>
    Private Shared Sub InDataFolder(ByVal prepare As Action, ByVal arguments() As String, ByVal wizardName As String, ByVal check As Action(Of Form, Control))
        Dim root As String = Path.Combine(Path.GetTempPath(), "allListOther_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(root)
        Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", root)
        ErrorLog.CreateErrorLogWriter(LogFileType.Text).ErrorLogPath = root
        Dim failure As Exception = Nothing
        Dim seen As Boolean = False
        Try
            prepare()
            Using timer As New Timer()
                timer.Interval = 200
                AddHandler timer.Tick, Sub()
                                           Dim wizard As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(open) open.GetType().Name = wizardName)
                                           If wizard Is Nothing OrElse seen Then Return
                                           seen = True
                                           Try
                                               check(wizard, wizard.Controls.Find("ContainerPanel", True).Single())
                                           Catch ex As Exception
                                               failure = ex
                                           End Try
                                           wizard.DialogResult = DialogResult.OK
                                       End Sub
                timer.Start()
                ListUpdater.Startup.Run(arguments)
                timer.Stop()
            End Using
            Assert.True(seen)
            If failure IsNot Nothing Then Throw failure
        Finally
            ErrorLog.CloseErrorLogWriter(ErrorLog.ActiveErrorLogWriter)
            ErrorLog.ActiveErrorLogWriter = Nothing
            Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", Nothing)
            Try
                Directory.Delete(root, True)
            Catch
            End Try
        End Try
    End Sub

End Class
