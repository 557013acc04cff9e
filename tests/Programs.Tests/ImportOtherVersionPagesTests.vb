Imports Pelvera.Dockit.Importing.Model
Imports Pelvera.Windows.Application.Logging

''' <summary>
''' The other version's task wizards (TaskNavigation navigators with their App/Scheduling views) in the form they run in
''' (TaskNavigation.TaskNavigatorForm, a 017 WizardForm) with the importer's task wizard session: a timer drives the
''' modal wizard as a user would; what the views saved is read back from the task.
''' </summary>
Public Class ImportOtherVersionPagesTests
    Implements IDisposable

    Private ReadOnly _root As String = Path.Combine(Path.GetTempPath(), "taskNavigation-" & Guid.NewGuid().ToString("N"))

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

    ''' <summary>
    ''' Shows the wizard and drives it: each view shown gets its values from onPage, then Next (Finish once Next is off).
    ''' A wizard stuck for a minute (a message box, a view that does not let it on) is closed.
    ''' </summary>
    Private Function RunWizard(ByVal task As App2.TaskSettings2, ByVal session As TaskWizard.TaskConfigurator,
                               ByVal createNavigator As Func(Of Panel, Pelvera.Windows.Application.UI.NavigatorBase),
                               ByVal onPage As Action(Of Control), ByVal pages As List(Of String)) As DialogResult
        Using host As New TaskNavigation.TaskNavigatorForm()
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
                    Dim page As Control = host.ContainerPanel.Controls(0)
                    If pages.Count > 0 AndAlso pages(pages.Count - 1) = page.GetType().Name Then Return
                    pages.Add(page.GetType().Name)
                    onPage(page)
                    ' Clicked after the tick returns, so a message box a view shows does not stop the timer.
                    If host.NextButton.Enabled Then
                        host.BeginInvoke(New Action(AddressOf host.NextButton.PerformClick))
                    Else
                        timer.Stop()
                        host.BeginInvoke(New Action(AddressOf host.FinishButton.PerformClick))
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

    ''' <summary>
    ''' Job 6 (permission mapping options) through the other version's full import wizard (ReportTaskNavigator): the batch
    ''' file, then the mapping templates view lists the saved domain, user and permission templates; the ones chosen, with
    ''' permission mapping on, are in the saved task. The file options step is there (a task that is not incremental).
    ''' </summary>
    <Fact>
    Public Sub ReportTaskWizardSavesTheChosenMappingTemplates()
        For Each folder As String In New String() {"Domain", "User", "Permission"}
            Directory.CreateDirectory(Path.Combine(Pelvera.DMS.TaskManager.ConfigFolderPath, folder))
            File.WriteAllText(Path.Combine(Pelvera.DMS.TaskManager.ConfigFolderPath, folder, "Contoso " & folder & ".xml"), "<Mapping/>")
        Next
        Dim batch As String = Path.Combine(_root, "batch.csv")
        File.WriteAllText(batch, "Name" & vbCrLf & "a.txt" & vbCrLf)
        Dim task As New App2.TaskSettings2("", TaskTypes.MigrationTask)
        Dim session As New TaskWizard.TaskConfigurator With {.TaskName = "", .TaskType = TaskTypes.MigrationTask, .ISNewTask = True, .ApplicationPath = _root}
        Dim pages As New List(Of String)

        Dim result As DialogResult = RunWizard(task, session, Function(panel) New TaskNavigation.ReportTaskNavigator(panel, task),
            Sub(page)
                Select Case page.GetType().Name
                    Case "BatchFilePage"
                        Find(page, "BatchFileTextBox").Text = batch
                    Case "MappingWizardView"
                        CType(Find(page, "YesToDomainOption"), RadioButton).Checked = True
                        CType(Find(page, "cboDomainMapping"), ComboBox).SelectedItem = "Contoso Domain"
                        CType(Find(page, "YesToPermission"), RadioButton).Checked = True
                        CType(Find(page, "cboPermissionMapping"), ComboBox).SelectedItem = "Contoso Permission"
                    Case "ScheduleTaskPage"
                        Find(page, "txtExportTaskName").Text = "Contoso records"
                        Find(page, "InteractiveProfileList").Text = "CONTOSO\importer"
                        Find(page, "PasswordTextBox").Text = "importer-pw"
                End Select
            End Sub, pages)

        Assert.Equal(DialogResult.OK, result)
        Assert.Equal(New String() {"BatchFilePage", "MetadataFilePage", "ColumnMappingView", "FileFolderRulesView", "MappingWizardView", "FileOptionsView",
                                   "MoveOptionsView", "ScheduleTaskPage", "ActivityView"}, pages)
        Dim saved As New TaskSettings("Contoso records", TaskTypes.MigrationTask)
        Assert.Equal(batch, saved.BatchFile.BatchFileName)
        Assert.Equal("Contoso Domain", saved.PermissionsMappingOptions.DomainTemplateName)
        Assert.Equal("", saved.PermissionsMappingOptions.UserTemplateName)
        Assert.Equal("Contoso Permission", saved.PermissionsMappingOptions.PermissionsTemplateName)
        Assert.Equal(Pelvera.Dockit.NTFSMappingOptions.MapPermissions, saved.PermissionsMappingOptions.NTFSPermissionsMappingOptions)
    End Sub

    ''' <summary>
    ''' Job 2 (edit a saved task) through the other version's main import wizard (MainTaskNavigator): the site view keeps the
    ''' saved task's site as it is (an unchanged site of a saved task is not connected again), and making the task
    ''' incremental on the file import step leaves the file options step out; the change is saved.
    ''' </summary>
    <Fact>
    Public Sub MainTaskWizardEditingASavedTaskMakesItIncrementalWithoutTheFileOptions()
        Directory.CreateDirectory(Path.Combine(Pelvera.DMS.TaskManager.TasksFolderPath, "Contoso nightly"))
        Dim savedTask As New App2.TaskSettings2("", TaskTypes.MigrationTask) With {.TaskName = "Contoso nightly"}
        savedTask.Site.URL = "http://intranet/sites/records"
        savedTask.Site.DomainUserName = "CONTOSO\importer"
        savedTask.Save()
        Dim task As New App2.TaskSettings2("Contoso nightly", TaskTypes.MigrationTask)
        Dim session As New TaskWizard.TaskConfigurator With {.TaskName = "Contoso nightly", .TaskType = TaskTypes.MigrationTask, .ISNewTask = False, .ApplicationPath = _root}
        Dim pages As New List(Of String)

        Dim result As DialogResult = RunWizard(task, session, Function(panel) New TaskNavigation.MainTaskNavigator(panel, task),
            Sub(page)
                Select Case page.GetType().Name
                    Case "ItemsSelectionPage"
                        CType(Find(page, "IncrementalCheckBox"), CheckBox).Checked = True
                    Case "ScheduleTaskPage"
                        Find(page, "InteractiveProfileList").Text = "CONTOSO\importer"
                        Find(page, "PasswordTextBox").Text = "importer-pw"
                End Select
            End Sub, pages)

        Assert.Equal(DialogResult.OK, result)
        Assert.Equal(New String() {"CredentialsView", "ItemsSelectionPage", "MetadataFilePage", "ColumnMappingView", "FileFolderRulesView", "MappingWizardView",
                                   "MoveOptionsView", "ScheduleTaskPage", "ActivityView"}, pages)
        Dim saved As New TaskSettings("Contoso nightly", TaskTypes.MigrationTask)
        Assert.True(saved.IncrementalMigrationDetails.PerformIncrementalMigration)
        Assert.Equal("http://intranet/sites/records", saved.Site.URL)
    End Sub

    ''' <summary>
    ''' Job 2 (edit a saved task) walked through every view of the metadata wizard (SimpleTaskNavigator) to Finish with
    ''' nothing changed but the account the schedule view asks for: the task keeps its append mode for new choice values.
    ''' </summary>
    <Fact>
    Public Sub EditedTaskWalkedToFinishKeepsItsAppendMode()
        Directory.CreateDirectory(Path.Combine(Pelvera.DMS.TaskManager.TasksFolderPath, "Contoso letters"))
        Dim savedTask As New App2.TaskSettings2("", TaskTypes.MetadataTask) With {.TaskName = "Contoso letters"}
        savedTask.Metadata.FillInFieldAppendType = FillInFieldAppendType.UseSharePointDefault
        savedTask.Save()
        Dim task As New App2.TaskSettings2("Contoso letters", TaskTypes.MetadataTask)
        Dim session As New TaskWizard.TaskConfigurator With {.TaskName = "Contoso letters", .TaskType = TaskTypes.MetadataTask, .ISNewTask = False, .ApplicationPath = _root}
        Dim pages As New List(Of String)

        Dim result As DialogResult = RunWizard(task, session, Function(panel) New TaskNavigation.SimpleTaskNavigator(panel, task),
            Sub(page)
                If page.GetType().Name = "ScheduleTaskPage" Then
                    Find(page, "InteractiveProfileList").Text = "CONTOSO\importer"
                    Find(page, "PasswordTextBox").Text = "importer-pw"
                End If
            End Sub, pages)

        Assert.Equal(DialogResult.OK, result)
        Assert.Contains("MetadataFilePage", pages)
        Assert.Equal(FillInFieldAppendType.UseSharePointDefault, New TaskSettings("Contoso letters", TaskTypes.MetadataTask).Metadata.FillInFieldAppendType)
    End Sub

    ''' <summary>
    ''' Job 7 (check-in options of a metadata task) through the other version's metadata wizard (SimpleTaskNavigator): its
    ''' mapping templates view offers no permission options (the task's settings action), and the check-in view's choices –
    ''' overwrite a file checked out to another user, update without a new version – are in the saved task.
    ''' </summary>
    <Fact>
    Public Sub MetadataTaskWizardSavesTheCheckInOptions()
        Dim task As New App2.TaskSettings2("", TaskTypes.MetadataTask)
        Dim session As New TaskWizard.TaskConfigurator With {.TaskName = "", .TaskType = TaskTypes.MetadataTask, .ISNewTask = True, .ApplicationPath = _root}
        Dim pages As New List(Of String)
        Dim permissionsShown As Boolean = True

        Dim result As DialogResult = RunWizard(task, session, Function(panel) New TaskNavigation.SimpleTaskNavigator(panel, task),
            Sub(page)
                Select Case page.GetType().Name
                    Case "MappingWizardView"
                        permissionsShown = Find(page, "PermissionPanel").Visible
                    Case "CheckinOptionsView"
                        CType(Find(page, "CUOverwriteOption"), RadioButton).Checked = True
                        CType(Find(page, "UpdateWithoutVersionOption"), RadioButton).Checked = True
                    Case "ScheduleTaskPage"
                        Find(page, "txtExportTaskName").Text = "Contoso metadata"
                        Find(page, "InteractiveProfileList").Text = "CONTOSO\importer"
                        Find(page, "PasswordTextBox").Text = "importer-pw"
                End Select
            End Sub, pages)

        Assert.Equal(DialogResult.OK, result)
        Assert.Equal(New String() {"MetadataFilePage", "ColumnMappingView", "FileFolderRulesView", "MappingWizardView", "CheckinOptionsView",
                                   "ScheduleTaskPage", "ActivityView"}, pages)
        Assert.False(permissionsShown)
        Dim saved As New TaskSettings("Contoso metadata", TaskTypes.MetadataTask)
        Assert.Equal(FileOptions.CheckedOutUserOptions.Overwrite, saved.FileOptions.UserCheckedOutAction)
        Assert.True(saved.FileOptions.VersionSuppressRequired)
    End Sub

    ''' <summary>
    ''' Job 6 on a saved task that maps permissions (MainTaskNavigator): No on the mapping templates view stops the mapping.
    ''' </summary>
    <Fact>
    Public Sub MappingViewSetToNoStopsThePermissionMapping()
        Directory.CreateDirectory(Path.Combine(Pelvera.DMS.TaskManager.TasksFolderPath, "Contoso shares"))
        Dim savedTask As New App2.TaskSettings2("", TaskTypes.MigrationTask) With {.TaskName = "Contoso shares"}
        savedTask.Site.URL = "http://intranet/sites/records"
        savedTask.PermissionsMappingOptions.NTFSPermissionsMappingOptions = Pelvera.Dockit.NTFSMappingOptions.MapPermissions
        savedTask.Save()
        Dim task As New App2.TaskSettings2("Contoso shares", TaskTypes.MigrationTask)
        Dim session As New TaskWizard.TaskConfigurator With {.TaskName = "Contoso shares", .TaskType = TaskTypes.MigrationTask, .ISNewTask = False, .ApplicationPath = _root}
        Dim pages As New List(Of String)

        Dim result As DialogResult = RunWizard(task, session, Function(panel) New TaskNavigation.MainTaskNavigator(panel, task),
            Sub(page)
                Select Case page.GetType().Name
                    Case "MappingWizardView"
                        CType(Find(page, "NoToPermission"), RadioButton).Checked = True
                    Case "ScheduleTaskPage"
                        Find(page, "InteractiveProfileList").Text = "CONTOSO\importer"
                        Find(page, "PasswordTextBox").Text = "importer-pw"
                End Select
            End Sub, pages)

        Assert.Equal(DialogResult.OK, result)
        Assert.Contains("MappingWizardView", pages)
        Assert.Equal(Pelvera.Dockit.NTFSMappingOptions.DoNotAssignNTFSPermissions,
                     New TaskSettings("Contoso shares", TaskTypes.MigrationTask).PermissionsMappingOptions.NTFSPermissionsMappingOptions)
    End Sub

End Class
