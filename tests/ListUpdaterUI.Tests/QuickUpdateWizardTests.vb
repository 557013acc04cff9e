Imports Pelvera.DocKIT.AllList.Updating.Model
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Dockit.AllList.UIManagement
Imports Pelvera.Dockit.AllList.UIManagement.Wizards

''' <summary>
''' The quick update wizard (QuickUpdateTaskWizard → DefaultTaskNavigator: account page, items page, settings page) as the
''' list updater's start opens it, behind its licence check (Startup.Run).
''' </summary>
Public Class QuickUpdateWizardTests

    ''' <summary>
    ''' A new quick task: the site address and the account typed on the first page go to the task and the wizard, which
    ''' the items page connects with (its connect reads DestinationSite.URL).
    ''' </summary>
    <Fact>
    Public Sub NewTaskTakesTheSiteAndAccountOfTheFirstPageToTheItemsPage()
        Dim shown As New List(Of String)
        InDataFolder(Sub()
                         RunWizard({"QuickNew", "AllListUpdatingTask", "Update"},
                                   Function(wizard)
                                       Dim account As QuickUpdateViews.UrlCredentialView = PageOf(Of QuickUpdateViews.UrlCredentialView)(wizard)
                                       account.UrlText.Text = "http://127.0.0.1/sites/quick/"
                                       account.OtherAccountOption.Checked = True
                                       account.UserNameText.Text = "admin"
                                       account.DomainText.Text = "TEST"
                                       DirectCast(wizard.Controls.Find("NextButton", True).Single(), Button).PerformClick()
                                       Dim items As QuickUpdateViews.UrlSelectionView = PageOf(Of QuickUpdateViews.UrlSelectionView)(wizard)
                                       Dim credential As Net.NetworkCredential = DirectCast(wizard.Credential, Net.NetworkCredential)
                                       shown.Add(items.GetType().Name & " " & DirectCast(wizard.Navigator, ITaskContext).TaskSettings.DestinationSite.URL & " " & credential.Domain & "\" & credential.UserName)
                                       Return DialogResult.Cancel
                                   End Function)
                     End Sub)
        Assert.Equal({"UrlSelectionView http://127.0.0.1/sites/quick TEST\admin"}, shown)
    End Sub

    ''' <summary>
    ''' A saved quick task opens with Finish on; a new site address on its first page and Finish save the task under its
    ''' name with that address.
    ''' </summary>
    <Fact>
    Public Sub FinishOnASavedTaskSavesTheChangedSite()
        Dim saved As String = Nothing
        InDataFolder(Sub()
                         Dim task As TaskSettings = TaskSettings.CreateInstance("", "AllListUpdatingTask")
                         task.TaskName = "QuickSaved"
                         task.TaskAction = Pelvera.DocKIT.AllList.BaseActionType.Update
                         task.DestinationSite.URL = "http://127.0.0.1/sites/old"
                         Assert.True(task.Save(True))
                         Dim finished As Boolean = RunWizard({"QuickSaved", "AllListUpdatingTask"},
                                   Function(wizard)
                                       PageOf(Of QuickUpdateViews.UrlCredentialView)(wizard).UrlText.Text = "http://127.0.0.1/sites/new"
                                       DirectCast(wizard.Controls.Find("FinishButton", True).Single(), Button).PerformClick()
                                       Return If(wizard.DialogResult = DialogResult.OK, DialogResult.OK, DialogResult.Cancel)
                                   End Function)
                         Assert.True(finished)
                         saved = TaskSettings.CreateInstance("QuickSaved", "AllListUpdatingTask").DestinationSite.URL
                     End Sub)
        Assert.Equal("http://127.0.0.1/sites/new", saved)
    End Sub

    ''' <summary>
    ''' The metadata options of a saved quick task on a list of the SharePoint stand-in: past the account page, the items
    ''' page's "apply metadata" (behind its connect: the page is handed the web a connection gives) opens the dialog on the
    ''' task's list; a value assigned to a column and OK go into the task, and Finish saves them.
    ''' </summary>
    <Fact>
    Public Sub MetadataDialogFromTheItemsPageKeepsTheAssignedValueInTheSavedTask()
        Dim shown As New List(Of String)
        Dim root As String = Path.Combine(Path.GetTempPath(), "allListQuickMeta_" & Guid.NewGuid().ToString("N"))
        Environment.SetEnvironmentVariable("SP_STANDIN_ROOT", Path.Combine(root, "store"))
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
            server.Start()
            InDataFolder(Sub()
                             Dim task As TaskSettings = TaskSettings.CreateInstance("", "AllListUpdatingTask")
                             task.TaskName = "QuickMeta"
                             task.TaskAction = Pelvera.DocKIT.AllList.BaseActionType.Update
                             task.DestinationSite.URL = siteUrl
                             task.DestinationSite.TargetLibraryUrl = siteUrl & "/Lists/Projects"
                             Assert.True(task.Save(True))
                             Dim web As Pelvera.SharePoint.Remoting.SPWeb = UpdaterOtherVersionTests.ConnectWeb(siteUrl)
                             Const flags As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
                             Dim state As Integer = 0
                             Dim ticks As Integer = 0
                             Using timer As New Timer()
                                 timer.Interval = 200
                                 AddHandler timer.Tick,
                                     Sub()
                                         Try
                                             Dim wizard As TaskWizardForm = Application.OpenForms.OfType(Of TaskWizardForm)().FirstOrDefault(Function(f) f.Visible)
                                             Dim values As MetadataOptionsDialog = Application.OpenForms.OfType(Of MetadataOptionsDialog)().FirstOrDefault(Function(f) f.Visible)
                                             If state = 0 AndAlso wizard IsNot Nothing Then
                                                 state = 1
                                                 DirectCast(wizard.Controls.Find("NextButton", True).Single(), Button).PerformClick()
                                                 Dim items As QuickUpdateViews.UrlSelectionView = PageOf(Of QuickUpdateViews.UrlSelectionView)(wizard)
                                                 GetType(QuickUpdateViews.UrlSelectionView).GetField("_web", flags).SetValue(items, web)
                                                 wizard.BeginInvoke(New MethodInvoker(Sub()
                                                                                          GetType(QuickUpdateViews.UrlSelectionView).GetMethod("ShowMetadataOptionsDialog", flags).Invoke(items, Nothing)
                                                                                          state = 3
                                                                                      End Sub))
                                             ElseIf state = 1 AndAlso values IsNot Nothing Then
                                                 Dim find = Function(name As String) CType(GetType(MetadataOptionsDialog).GetProperty(name, flags).GetValue(values), Control)
                                                 Dim combo As ComboBox = DirectCast(find("FieldNameComboBox"), ComboBox)
                                                 ticks += 1
                                                 ' The fields are loaded on the status dialog's worker: wait until it has closed.
                                                 If (combo.Items.Count = 0 OrElse Application.OpenForms.OfType(Of Pelvera.Windows.Application.UI.ProcessStatusDialog)().Any()) AndAlso ticks < 50 Then Return
                                                 state = 2
                                                 combo.SelectedItem = combo.Items.Cast(Of Object)().First(Function(item) item.ToString() = "Modified By")
                                                 find("ValueTextBox").Text = "TEST\admin"
                                                 DirectCast(find("AssignValueToFileButton"), Button).PerformClick()
                                                 shown.Add("rows " & DirectCast(find("FileMetadataView"), DataGridView).Rows.Count)
                                                 values.OKButton.PerformClick()
                                             ElseIf state = 3 AndAlso wizard IsNot Nothing Then
                                                 timer.Stop()
                                                 shown.Add("columns " & String.Join(",", DirectCast(wizard.Navigator, ITaskContext).TaskSettings.FileMetadataColumns.Cast(Of Object)().Select(Function(c) CStr(CallByName(c, "ColumnName", CallType.Get)))))
                                                 ' The items page asks for picked items before it lets Finish go (none can be added here): Finish
                                                 ' from the account page.
                                                 DirectCast(wizard.Controls.Find("BackButton", True).Single(), Button).PerformClick()
                                                 DirectCast(wizard.Controls.Find("FinishButton", True).Single(), Button).PerformClick()
                                                 If wizard.DialogResult <> DialogResult.OK Then wizard.DialogResult = DialogResult.Cancel
                                             End If
                                         Catch ex As Exception
                                             shown.Add(ex.ToString().Replace(vbLf, " "))
                                             timer.Stop()
                                             For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                                 f.DialogResult = DialogResult.Cancel
                                             Next
                                         End Try
                                     End Sub
                                 timer.Start()
                                 shown.Add("saved " & ListUpdater.Startup.Run({"QuickMeta", "AllListUpdatingTask"}))
                                 timer.Stop()
                             End Using
                             Dim columns = TaskSettings.CreateInstance("QuickMeta", "AllListUpdatingTask").FileMetadataColumns
                             shown.Add("kept " & String.Join(",", columns.Cast(Of Object)().Select(Function(c) CStr(CallByName(c, "ColumnName", CallType.Get)) & "=" & CStr(CallByName(c, "Value", CallType.Get)))))
                         End Sub)
        Finally
            server.Dispose()
            Environment.SetEnvironmentVariable("SP_STANDIN_ROOT", Nothing)
            Try
                Directory.Delete(root, True)
            Catch
            End Try
        End Try
        Assert.Equal({"rows 1", "columns Modified By", "saved True", "kept Modified By=TEST\admin"}, shown)
    End Sub

    Private Shared Function PageOf(Of T As Control)(ByVal wizard As Form) As T
        Return wizard.Controls.Find("ContainerPanel", True).Single().Controls.OfType(Of T)().Single(Function(page) page.Visible)
    End Function

    ''' <summary>Starts the wizard; once it is shown, step runs on it and its answer closes it. Gives what Run gives.</summary>
    Private Shared Function RunWizard(ByVal arguments() As String, ByVal [step] As Func(Of TaskWizardForm, DialogResult)) As Boolean
        Using timer As New Timer()
            timer.Interval = 200
            AddHandler timer.Tick, Sub()
                                       Dim wizard As TaskWizardForm = Application.OpenForms.OfType(Of TaskWizardForm)().FirstOrDefault(Function(f) f.Visible)
                                       If wizard Is Nothing Then Return
                                       timer.Stop()
                                       Dim answer As DialogResult = DialogResult.Cancel
                                       Try
                                           answer = [step](wizard)
                                       Finally
                                           If wizard.Visible Then wizard.DialogResult = answer
                                       End Try
                                   End Sub
            timer.Start()
            Return ListUpdater.Startup.Run(arguments)
        End Using
    End Function

    Private Shared Sub InDataFolder(ByVal check As Action)
        Dim root As String = Path.Combine(Path.GetTempPath(), "allListQuickWizard_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(root)
        Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", root)
        ErrorLog.CreateErrorLogWriter(LogFileType.Text).ErrorLogPath = root
        Try
            check()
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
