Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Dockit.AllList.UIManagement

''' <summary>
''' Job 2 (a quick, rule-based update of picked list items) and job 5's pickers through the other version's task wizard
''' (022_Pelvera/chain) as the list updater's start opens it: ListUpdater.exe &lt;task&gt; AllListUpdatingTask
''' GetUpdateListItem → TaskWizard.WizardBase → TaskWizardForm2 → SetupTaskNavigator's summary → site page → items page,
''' against the SharePoint stand-in. The site page's connection is made behind 032's request-parity check (its key is a
''' hidden string): the test hands the pages the web that the connection gives.
''' </summary>
Public Class QuickUpdateChainTests

    Private Const Flags As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance

    ''' <summary>
    ''' The site page's Next reaches the items page, which reads its host (a new task); its item picker
    ''' (CredentialDialogs/ItemSelectionForm) lists the site's lists, picks the task's and shows its item; the "new values" dialog opens on
    ''' that list, its "Modified By" column opens the people picker; the conditions dialog opens; the last page names the
    ''' task and Finish saves it with the site and account of the site page.
    ''' </summary>
    <Fact>
    Public Sub QuickTaskGoesFromTheSitePageThroughItsItemsDialogsToASavedTask()
        Dim shown As New List(Of String)
        InStandIn(
            Sub(siteUrl, web)
                Dim state As Integer = 0
                Dim ticks As Integer = 0
                Using timer As New Timer()
                    timer.Interval = 200
                    AddHandler timer.Tick,
                        Sub()
                            Try
                                Dim open As List(Of Form) = Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Visible).ToList()
                                Dim wizard As Form = open.FirstOrDefault(Function(f) TypeOf f Is TaskWizard.TaskWizardForm2)
                                Dim values As MetadataOptionsDialog = open.OfType(Of MetadataOptionsDialog)().FirstOrDefault()
                                Dim people As Form = open.FirstOrDefault(Function(f) TypeOf f Is Pelvera.SharePoint.Remoting.UI.PeoplePickerDialog)
                                Dim conditions As UpdateConditionsDialog = open.OfType(Of UpdateConditionsDialog)().FirstOrDefault()
                                Dim picker As CredentialDialogs.ItemSelectionForm = open.OfType(Of CredentialDialogs.ItemSelectionForm)().FirstOrDefault()
                                If state = 0 AndAlso wizard IsNot Nothing Then
                                    state = 1
                                    Dim container As Control = wizard.Controls.Find("ContainerPanel", True).Single()
                                    Dim nextButton As Button = DirectCast(wizard.Controls.Find("NextButton", True).Single(), Button)
                                    nextButton.PerformClick()
                                    Dim site As SiteWizard.SiteConnectionView = container.Controls.OfType(Of SiteWizard.SiteConnectionView)().Single(Function(c) c.Visible)
                                    Field(Of TextBox)(site, "URLTextBox").Text = siteUrl
                                    site.ProfileList.Text = "TEST\admin"
                                    Field(Of TextBox)(site, "PasswordTextBox").Text = "admin-pw"
                                    GetType(SiteWizard.SiteConnectionView).GetField("SPWeb", Flags).SetValue(site, web)
                                    Field(Of TextBox)(site, "URLTextBox").Tag = web.Url
                                    nextButton.PerformClick()
                                    Dim items As SiteWizard.ItemUpdateView = container.Controls.OfType(Of SiteWizard.ItemUpdateView)().Single(Function(c) c.Visible)
                                    shown.Add(items.GetType().Name & " new " & Field(Of Boolean)(items, "isNewTask"))
                                    ' What the items page's connect (behind the parity check) gives: the web; then the page's
                                    ' commands past their connect: the item picker, the new values, the conditions.
                                    GetType(SiteWizard.ItemUpdateView).GetField("m_Web", Flags).SetValue(items, web)
                                    GetType(SiteWizard.ItemUpdateView).GetField("m_ConnectedSiteURL", Flags).SetValue(items, siteUrl)
                                    state = 7
                                    wizard.BeginInvoke(New MethodInvoker(
                                        Sub()
                                            GetType(SiteWizard.ItemUpdateView).GetMethod("SaveToTaskSettings", Flags).Invoke(items, Nothing)
                                            state = 1
                                            GetType(SiteWizard.ItemUpdateView).GetMethod("ShowMetadataEditor", Flags).Invoke(items, Nothing)
                                            state = 4
                                            GetType(SiteWizard.ItemUpdateView).GetMethod("ShowConditionEditor", Flags).Invoke(items, {"Update"})
                                            state = 6
                                        End Sub))
                                ElseIf state = 7 AndAlso picker IsNot Nothing Then
                                    ' The item picker on the task's site: its list menu, and the task's list picked there.
                                    Dim lists As ToolStripDropDownButton = Field(Of ToolStripDropDownButton)(picker, "ListDropDownMenuButton")
                                    If lists.DropDownItems.Count = 0 AndAlso ticks < 50 Then
                                        ticks += 1
                                        Return
                                    End If
                                    state = 8
                                    ticks = 0
                                    shown.Add("picker " & Field(Of ToolStripTextBox)(picker, "SourceWebTextBox").Text & " " & String.Join(",", lists.DropDownItems.Cast(Of ToolStripItem)().Select(Function(item) item.Text)))
                                    lists.DropDownItems.Cast(Of ToolStripItem)().First(Function(item) item.Text = "Projects").PerformClick()
                                    shown.Add("picked list " & (picker.ObjectType = Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectType.List))
                                    state = 9
                                ElseIf state = 9 AndAlso picker IsNot Nothing Then
                                    ' The picked list's tree, and its items once the list node is selected.
                                    Dim tree As TreeView = Field(Of TreeView)(picker, "SourceTreeView")
                                    Dim entries As ListView = Field(Of ListView)(picker, "SourceListView")
                                    ticks += 1
                                    If tree.Nodes.Count > 0 AndAlso tree.SelectedNode Is Nothing Then tree.SelectedNode = tree.Nodes(0)
                                    If entries.Items.Count = 0 AndAlso ticks < 50 Then Return
                                    shown.Add("tree " & tree.Nodes(0).Text & " " & entries.Items(0).Text)
                                    ' The opened list's views fill the picker's view menu.
                                    shown.Add("views " & String.Join(",", Field(Of ContextMenuStrip)(picker, "SourceViewList").Items.Cast(Of ToolStripItem)().Select(Function(item) item.Text)))
                                    state = 10
                                    Field(Of Button)(picker, "OK_Button").PerformClick()
                                ElseIf state = 1 AndAlso values IsNot Nothing Then
                                    Dim combo As ComboBox = Field(Of ComboBox)(values, "FieldNameComboBox")
                                    ' The fields are loaded on the status dialog's worker: wait until it has closed.
                                    If (combo.Items.Count = 0 OrElse Application.OpenForms.OfType(Of Pelvera.Windows.Application.UI.ProcessStatusDialog)().Any()) AndAlso ticks < 50 Then
                                        ticks += 1
                                        Return
                                    End If
                                    state = 2
                                    Dim editor As Object = combo.Items.Cast(Of Object)().First(Function(item) item.ToString() = "Modified By")
                                    combo.SelectedItem = editor
                                    shown.Add("values " & values.SelectMetadataValuesButton.Enabled)
                                    values.BeginInvoke(New MethodInvoker(Sub()
                                                                             values.SelectMetadataValuesButton.PerformClick()
                                                                             state = 3
                                                                         End Sub))
                                ElseIf state = 2 AndAlso people IsNot Nothing Then
                                    shown.Add("people " & people.Text)
                                    people.DialogResult = DialogResult.Cancel
                                ElseIf state = 3 AndAlso values IsNot Nothing Then
                                    values.Close()
                                ElseIf state = 4 AndAlso conditions IsNot Nothing Then
                                    state = 5
                                    shown.Add(conditions.GetType().Name)
                                    conditions.DialogResult = DialogResult.Cancel
                                ElseIf state = 6 AndAlso wizard IsNot Nothing Then
                                    ' On to the last page, which names the task; Finish saves it.
                                    timer.Stop()
                                    DirectCast(wizard.Controls.Find("NextButton", True).Single(), Button).PerformClick()
                                    wizard.Controls.Find("txtExportTaskName", True).Single().Text = "QuickItems"
                                    Dim finish As Button = DirectCast(wizard.Controls.Find("FinishButton", True).Single(), Button)
                                    shown.Add("finish " & finish.Enabled)
                                    finish.PerformClick()
                                    If wizard.Visible AndAlso wizard.DialogResult <> DialogResult.OK Then
                                        shown.Add("not saved")
                                        wizard.DialogResult = DialogResult.Cancel
                                    End If
                                End If
                            Catch ex As Exception
                                shown.Add(ex.ToString())
                                timer.Stop()
                                For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                    f.DialogResult = DialogResult.OK
                                Next
                            End Try
                        End Sub
                    timer.Start()
                    shown.Add("saved " & ListUpdater.Startup.Run({"QuickItems", "AllListUpdatingTask", "GetUpdateListItem"}))
                    timer.Stop()
                End Using
                ' The saved task keeps the site and the account of the site page.
                Dim saved As String = File.ReadAllText(Path.Combine(Pelvera.DMS.TaskManager.TasksFolderPath, "QuickItems", "Details.XML"))
                shown.Add("site " & (saved.Contains(web.Url) AndAlso saved.Contains("TEST\admin")))
            End Sub)
        Assert.Equal({"ItemUpdateView new True", "picker /sites/updater Projects", "picked list True", "tree Projects Alpha", "views All Items", "values True", "people People Picker Dialog", "UpdateConditionsDialog", "finish True", "saved True", "site True"}, shown)
    End Sub

    Private Shared Function Field(Of T)(ByVal owner As Object, ByVal name As String) As T
        ' A designer's WithEvents control is a property over a field of its own.
        Dim member As Reflection.PropertyInfo = owner.GetType().GetProperty(name, Flags)
        Return DirectCast(If(member IsNot Nothing, member.GetValue(owner), owner.GetType().GetField(name, Flags).GetValue(owner)), T)
    End Function

    ''' <summary>
    ''' Runs the check in a data folder of its own with the SharePoint stand-in serving one site with a list
    ''' (Projects, one item), and hands it the site's address and its web as a connection gives it.
    ''' </summary>
    Private Shared Sub InStandIn(ByVal check As Action(Of String, Pelvera.SharePoint.Remoting.SPWeb))
        Dim root As String = Path.Combine(Path.GetTempPath(), "allListQuick_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(root, "log"))
        Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", root)
        Environment.SetEnvironmentVariable("SP_STANDIN_ROOT", Path.Combine(root, "store"))
        ErrorLog.CreateErrorLogWriter(LogFileType.Text).ErrorLogPath = Path.Combine(root, "log")
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, Net.IPEndPoint).Port
        probe.Stop()
        Dim siteUrl As String = "http://127.0.0.1:" & port & "/sites/updater"
        Dim server As New SharePointServer.StandInServer(New SharePointServer.ServerOptions With {.Port = port, .Root = Path.Combine(root, "store"), .Version = "14.0.0.7015"})
        Try
            Microsoft.SharePoint.Client.StandIn.SiteStore.CreateList(Microsoft.SharePoint.Client.StandIn.SiteStore.EnsureWeb(siteUrl, "Updater", "TEST\admin"), "Projects", 100).Save()
            File.WriteAllText(Path.Combine(Microsoft.SharePoint.Client.StandIn.SiteStore.HostFolder("127.0.0.1"), SharePointServer.Authenticator.AccountsFile),
                "[{""LoginName"":""TEST\\admin"",""Password"":""admin-pw"",""Provider"":""windows""}]")
            Using context As New Microsoft.SharePoint.Client.ClientContext(siteUrl)
                Dim item As Microsoft.SharePoint.Client.ListItem = context.Web.Lists.GetByTitle("Projects").AddItem(New Microsoft.SharePoint.Client.ListItemCreationInformation())
                item("Title") = "Alpha"
                item.Update()
                context.ExecuteQuery()
            End Using
            server.Start()
            check(siteUrl, UpdaterOtherVersionTests.ConnectWeb(siteUrl))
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

End Class
