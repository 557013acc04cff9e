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
