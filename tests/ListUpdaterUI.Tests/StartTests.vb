Imports Pelvera.DocKIT.AllList.Updating.Model
Imports Pelvera.Windows.Application.Logging

' The tests point the program's data folder (an environment variable) at a folder of their own: one after the other.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The list updater's start (starts/ListUpdater), behind its licence check (Startup.Run).
''' Job 6, copy a task under a new name: the start (starts/ListUpdater) with the arguments
''' "task type copy new-name", behind its licence check, through 022's task copier (a taken name or a task that no saved
''' task has copies nothing).
''' </summary>
Public Class StartTests

    ''' <summary>The batch updating task type (023's ListManagement.AllListUpdatingBatchMode).</summary>
    Private Const UpdatingTask As String = "AllListUpdatingBatchMode"

    <Fact>
    Public Sub CopyArgumentsSaveTheTaskUnderTheNewNameAndRefuseATakenNameOrAMissingTask()
        Dim root As String = Path.Combine(Path.GetTempPath(), "allListStart_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(root)
        Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", root)
        ErrorLog.CreateErrorLogWriter(LogFileType.Text).ErrorLogPath = root
        Try
            Dim task As TaskSettings = TaskSettings.CreateInstance("", UpdatingTask)
            task.TaskName = "UpdateContacts"
            task.DestinationSite.URL = "http://127.0.0.1:1/sites/test"
            task.DestinationSite.TargetLibraryUrl = "Lists/Contacts"
            Assert.True(task.Save(True))

            Assert.False(ListUpdater.Startup.Run({"UpdateContacts", UpdatingTask, "copy", "UpdateContacts"}))
            Assert.False(ListUpdater.Startup.Run({"NoSuchTask", UpdatingTask, "copy", "NoSuchTask2"}))
            Assert.True(ListUpdater.Startup.Run({"UpdateContacts", UpdatingTask, "copy", "UpdateContacts2"}))

            Dim copy As TaskSettings = TaskSettings.CreateInstance("UpdateContacts2", UpdatingTask)
            Assert.Equal("UpdateContacts2", copy.TaskName)
            Assert.Equal("http://127.0.0.1:1/sites/test", copy.DestinationSite.URL)
            Assert.Equal("Lists/Contacts", copy.DestinationSite.TargetLibraryUrl)
            Assert.Equal("http://127.0.0.1:1/sites/test", TaskSettings.CreateInstance("UpdateContacts", UpdatingTask).DestinationSite.URL)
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

    ''' <summary>
    ''' Job 2, a quick (rule-based) update task: a task name that no saved task has opens the quick-update wizard
    ''' (TaskWizardManager picks it for every type but the library one) on its first page, the account page, with
    ''' Finish off until the task is defined; cancelling saves nothing.
    ''' </summary>
    <Fact>
    Public Sub TaskAndTypeOpenTheQuickUpdateWizardOnItsAccountPage()
        Dim shown As Tuple(Of String, String, Boolean) = RunInDataFolder(Function() ListUpdater.Startup.Run({"Contacts", "AllListUpdatingTask"}), "QuickUpdateTaskWizard")
        Assert.Equal("UrlCredentialView", shown.Item2)
        Assert.False(shown.Item3)
    End Sub

    ''' <summary>
    ''' Job 1, a batch update task from a lookup file: the library task type (TaskWizardManager's LibraryTaskTypeName,
    ''' a placeholder) with the action Update opens the library wizard on its first page, the lookup file's load options.
    ''' </summary>
    <Fact>
    Public Sub LibraryTypeWithAnActionOpensTheBatchWizardOnItsLoadOptionsPage()
        Dim shown As Tuple(Of String, String, Boolean) = RunInDataFolder(Function() ListUpdater.Startup.Run({"Contacts", "LibraryTaskTypeName", "Update"}), "LibraryTaskWizard")
        Assert.Equal("MappingLoadOption", shown.Item2)
    End Sub

    ''' <summary>
    ''' A rollback task of the library type opens the library wizard on its list page (BatchTaskNavigator's SourceList,
    ''' UpdateViews/LookupFileView), whose lookup file dialog takes its filter from the page's resources.
    ''' </summary>
    <Fact>
    Public Sub LibraryTypeWithRollbackOpensTheBatchWizardOnItsListPage()
        Dim shown As Tuple(Of String, String, Boolean) = RunInDataFolder(Function() ListUpdater.Startup.Run({"Contacts", "LibraryTaskTypeName", "Rollback"}), "LibraryTaskWizard")
        Assert.Equal("LookupFileView", shown.Item2)
    End Sub

    ''' <summary>
    ''' Runs the start in a data folder of its own; once the wizard form is shown, notes its type, the page in its
    ''' page panel and whether Finish is on, and cancels it. Run must then answer False (nothing saved).
    ''' </summary>
    Private Shared Function RunInDataFolder(ByVal start As Func(Of Boolean), ByVal wizardName As String) As Tuple(Of String, String, Boolean)
        Dim root As String = Path.Combine(Path.GetTempPath(), "allListStart_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(root)
        Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", root)
        ErrorLog.CreateErrorLogWriter(LogFileType.Text).ErrorLogPath = root
        Dim shown As Tuple(Of String, String, Boolean) = Nothing
        Try
            Using timer As New Timer()
                timer.Interval = 200
                AddHandler timer.Tick, Sub()
                                           Dim wizard As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(open) open.GetType().Name = wizardName)
                                           If wizard Is Nothing OrElse shown IsNot Nothing Then Return
                                           Dim pages As Control = wizard.Controls.Find("ContainerPanel", True).Single()
                                           Dim page As String = If(pages.Controls.Count > 0, pages.Controls(0).GetType().Name, String.Empty)
                                           shown = Tuple.Create(wizard.GetType().Name, page, wizard.Controls.Find("FinishButton", True).Single().Enabled)
                                           wizard.DialogResult = DialogResult.Cancel
                                       End Sub
                timer.Start()
                Assert.False(start())
                timer.Stop()
            End Using
            Assert.NotNull(shown)
            Assert.False(Directory.Exists(Path.Combine(root, "Tasks", "Contacts")))
            Return shown
        Finally
            ErrorLog.CloseErrorLogWriter(ErrorLog.ActiveErrorLogWriter)
            ErrorLog.ActiveErrorLogWriter = Nothing
            Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", Nothing)
            Try
                Directory.Delete(root, True)
            Catch
            End Try
        End Try
    End Function

End Class
