Imports Pelvera.Dockit.Importing.Model
Imports Pelvera.Dockit.UIManagement.Wizard
Imports Pelvera.Dockit.UIManagement.Wizard.Navigators
Imports Pelvera.Windows.Application.Logging

''' <summary>
''' Job 2 of the importer: the quick/blank, OneDrive and metadata-file wizards (Wizard/Navigators) as a task manager
''' command opens them: the task and the session (TaskWizard.TaskConfigurator) handed to the host
''' (Wizard.WizardContainer) with the navigator of the wizard, ShowDialog. A timer drives the modal wizard as a user
''' would (the page's boxes, Next, then Finish on the last page); the saved task is read back from the tasks folder.
''' </summary>
Public Class ImportNavigatorsTests
    Implements IDisposable

    Private ReadOnly _root As String = Path.Combine(Path.GetTempPath(), "navigators-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(Path.Combine(_root, "log"))
        Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", Path.Combine(_root, "data"))
        ErrorLog.CreateErrorLogWriter(LogFileType.Text).ErrorLogPath = Path.Combine(_root, "log")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ErrorLog.CloseErrorLogWriter(ErrorLog.ActiveErrorLogWriter)
        Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", Nothing)
        Try
            Directory.Delete(_root, True)
        Catch ex As IOException
        End Try
    End Sub

    Private Shared Function Find(ByVal parent As Control, ByVal name As String) As Control
        Dim found As Control() = parent.Controls.Find(name, True)
        Return If(found.Length = 0, Nothing, found(0))
    End Function

    Private Shared Function FindButton(ByVal parent As Control, ByVal text As String) As Button
        For Each child As Control In parent.Controls
            If TypeOf child Is Button AndAlso child.Text = text Then Return CType(child, Button)
            Dim inner As Button = FindButton(child, text)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens the wizard as a command does and drives it: each page shown gets its values from onPage, then Next (Finish
    ''' once Next is off). A wizard stuck for a minute (a message box, a page that does not let it on) is closed.
    ''' </summary>
    Private Function RunWizard(ByVal task As TaskSettings, ByVal session As TaskWizard.TaskConfigurator,
                               ByVal createNavigator As Func(Of Panel, Pelvera.Windows.Application.UI.NavigatorBase),
                               ByVal onPage As Action(Of Control), ByVal pages As List(Of String)) As DialogResult
        Using host As New WizardContainer()
            host.TaskSettings = task
            host.WizardBaseObject = session
            host.Navigator = createNavigator(host.ContainerPanel)
            Dim started As DateTime = DateTime.Now
            Dim timer As New Timer With {.Interval = 200}
            AddHandler timer.Tick,
                Sub()
                    If DateTime.Now - started > TimeSpan.FromSeconds(60) Then
                        timer.Stop()
                        For Each open As Form In New List(Of Form)(Application.OpenForms.Cast(Of Form)())
                            open.DialogResult = DialogResult.Abort
                        Next
                        Return
                    End If
                    If Not host.Visible OrElse host.ContainerPanel.Controls.Count = 0 Then Return
                    ' A page's progress dialog (ProcessStatusUpdater, modal) is up: wait until the page is back.
                    If Application.OpenForms.Cast(Of Form)().Any(Function(open) open IsNot host AndAlso open.Visible AndAlso open.Modal) Then Return
                    Dim page As Control = host.ContainerPanel.Controls(0)
                    If pages.Count > 0 AndAlso pages(pages.Count - 1) = page.GetType().Name Then Return
                    pages.Add(page.GetType().Name)
                    onPage(page)
                    Dim nextButton As Button = FindButton(host, "Next >")
                    If nextButton.Enabled Then
                        nextButton.PerformClick()
                    Else
                        timer.Stop()
                        FindButton(host, "Finish").PerformClick()
                    End If
                End Sub
            timer.Start()
            Try
                Return host.ShowDialog()
            Finally
                timer.Dispose()
            End Try
        End Using
    End Function

    ''' <summary>The last page: the task's name, and the account the run connects with (a new profile and its password).</summary>
    Private Shared Sub EnterTaskSettings(ByVal page As Control, ByVal taskName As String)
        Dim settingsPage As Pelvera.Dockit.UIManagement.Wizard.Pages.TaskSettingsPage = CType(page, Pelvera.Dockit.UIManagement.Wizard.Pages.TaskSettingsPage)
        settingsPage.txtExportTaskName.Text = taskName
        settingsPage.InteractiveProfileList.Text = "CONTOSO\importer"
        For Each box As Control In settingsPage.InteractiveProfileList.Parent.Controls
            If TypeOf box Is TextBox AndAlso CType(box, TextBox).UseSystemPasswordChar Then box.Text = "importer-pw"
        Next
    End Sub

    <Fact>
    Public Sub BlankWizardSavesTheNewTask()
        Dim task As New TaskSettings("", TaskTypes.MigrationTask)
        Dim session As New TaskWizard.TaskConfigurator With {.TaskName = "", .TaskType = TaskTypes.MigrationTask, .ISNewTask = True, .ApplicationPath = _root}
        Dim pages As New List(Of String)

        Dim result As DialogResult = RunWizard(task, session, Function(panel) New BlankTaskNavigator(panel, task),
            Sub(page)
                Select Case page.GetType().Name
                    Case "URLSelectionPage"
                        Find(page, "SiteUrlTextBox").Text = "http://intranet/sites/records/"
                    Case "TaskSettingsPage"
                        EnterTaskSettings(page, "Records import")
                End Select
            End Sub, pages)

        Assert.Equal(DialogResult.OK, result)
        Assert.Equal(New String() {"URLSelectionPage", "ItemsSelectionPage", "MappingLoadPage", "ColumnMappingPage", "FilterConditionsPage", "MappingPage",
                                   "FileOptionsPage", "PostMigrationSettingsPage", "TaskSettingsPage"}, pages)
        Dim saved As New TaskSettings("Records import", TaskTypes.MigrationTask)
        Assert.Equal("http://intranet/sites/records", saved.Site.URL)
        Assert.Equal("CONTOSO\importer", saved.Site.DomainUserName)
        Assert.True(Pelvera.DMS.ProfileManagerBase.IsProfileExists("CONTOSO\importer"))
    End Sub

    <Fact>
    Public Sub BlankWizardForAnIncrementalTaskLeavesOutTheFileOptions()
        Dim task As New TaskSettings("", TaskTypes.MigrationTask)
        Dim session As New TaskWizard.TaskConfigurator With {.TaskName = "", .TaskType = TaskTypes.MigrationTask, .ISNewTask = True, .ApplicationPath = _root}
        Dim pages As New List(Of String)

        Dim result As DialogResult = RunWizard(task, session, Function(panel) New BlankTaskNavigator(panel, task),
            Sub(page)
                Select Case page.GetType().Name
                    Case "URLSelectionPage"
                        Find(page, "SiteUrlTextBox").Text = "http://intranet/sites/records"
                    Case "ItemsSelectionPage"
                        CType(Find(page, "IncrementalCheckBox"), CheckBox).Checked = True
                    Case "TaskSettingsPage"
                        EnterTaskSettings(page, "Nightly records")
                End Select
            End Sub, pages)

        Assert.Equal(DialogResult.OK, result)
        Assert.DoesNotContain("FileOptionsPage", pages)
        Assert.Equal("TaskSettingsPage", pages(pages.Count - 1))
        Assert.True(New TaskSettings("Nightly records", TaskTypes.MigrationTask).IncrementalMigrationDetails.PerformIncrementalMigration)
    End Sub

    <Fact>
    Public Sub OneDriveWizardSavesTheTaskWithItsAdminCenter()
        Dim task As New TaskSettings("", TaskTypes.SharepointOnlineImport)
        Dim session As New TaskWizard.TaskConfigurator With {.TaskName = "", .TaskType = TaskTypes.SharepointOnlineImport, .ISNewTask = True, .ApplicationPath = _root}
        Dim pages As New List(Of String)

        Dim result As DialogResult = RunWizard(task, session, Function(panel) New OneDriveBlankTaskNavigator(panel, task),
            Sub(page)
                Select Case page.GetType().Name
                    Case "OneDriveURLSelectionPage"
                        Find(page, "AdminCenterUrlTextBox").Text = "https://contoso-admin.example.com/"
                    Case "TaskSettingsPage"
                        EnterTaskSettings(page, "OneDrive handover")
                End Select
            End Sub, pages)

        Assert.Equal(DialogResult.OK, result)
        Assert.Equal(New String() {"OneDriveURLSelectionPage", "ItemsSelectionPage", "MappingLoadPage", "ColumnMappingPage", "MappingPage", "FileOptionsPage",
                                   "TaskSettingsPage"}, pages)
        Assert.Equal("https://contoso-admin.example.com", New TaskSettings("OneDrive handover", TaskTypes.SharepointOnlineImport).Site.AdminCenterURL)
    End Sub

    <Fact>
    Public Sub MetadataFileWizardSavesTheTaskWithItsBatchFile()
        Dim batchFile As String = Path.Combine(_root, "batch.csv")
        File.WriteAllText(batchFile, "Path,Destination" & vbCrLf & "C:\Reports\q1.docx,Shared Documents" & vbCrLf)
        Dim task As New TaskSettings("", TaskTypes.MetadataTask)
        Dim session As New TaskWizard.TaskConfigurator With {.TaskName = "", .TaskType = TaskTypes.MetadataTask, .ISNewTask = True, .ApplicationPath = _root}
        Dim pages As New List(Of String)

        Dim result As DialogResult = RunWizard(task, session, Function(panel) New MetadataFileNavigator(panel, task),
            Sub(page)
                Select Case page.GetType().Name
                    Case "BatchFilePage"
                        Find(page, "BatchFileTextBox").Text = batchFile
                    Case "TaskSettingsPage"
                        EnterTaskSettings(page, "Quarterly batch")
                End Select
            End Sub, pages)

        Assert.Equal(DialogResult.OK, result)
        Assert.Equal(New String() {"BatchFilePage", "MappingLoadPage", "ColumnMappingPage", "FilterConditionsPage", "MappingPage", "FileOptionsPage",
                                   "PostMigrationSettingsPage", "TaskSettingsPage"}, pages)
        Dim saved As New TaskSettings("Quarterly batch", TaskTypes.MetadataTask)
        Assert.Equal(batchFile, saved.BatchFile.BatchFileName)
        Assert.Equal(TaskTypes.MetadataTask, saved.TaskType)
    End Sub

End Class
