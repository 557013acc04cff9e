Imports Pelvera.Dockit.Importing.Model
Imports Pelvera.Dockit
Imports Pelvera.Windows.Application.Logging

''' <summary>
''' Jobs 1 and 2 of the importer: the new/edit task wizard as the task manager's command opens it
''' (TaskWizard.TaskConfigurator.ShowWizard → TaskWizardForm → the TaskWizard2 navigator of the task's type → its pages).
''' The wizard is modal: a timer drives it as a user would (the pages' controls, Next, Finish), then the saved task is read
''' back from the tasks folder.
''' </summary>
Public Class ImportTaskWizardTests
    Implements IDisposable

    ' The type TaskWizardForm opens with the simple task's navigator (SimpleTaskPage).
    Private Const SimpleTaskType As String = "SourceSharePointWorkspace"

    Private ReadOnly _root As String = Path.Combine(Path.GetTempPath(), "task-wizard-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _metadataFile As String

    Public Sub New()
        Directory.CreateDirectory(Path.Combine(_root, "log"))
        Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", Path.Combine(_root, "data"))
        ErrorLog.CreateErrorLogWriter(LogFileType.Text).ErrorLogPath = Path.Combine(_root, "log")
        ' The task page reads its file through a lower-cased path.
        _metadataFile = Path.Combine(_root, "metadata.csv")
        File.WriteAllText(_metadataFile, "Name,Title" & vbCrLf & "report.txt,Report" & vbCrLf)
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

    Private Shared Function FindAll(Of T As Control)(ByVal parent As Control) As List(Of T)
        Dim found As New List(Of T)
        For Each child As Control In parent.Controls
            If TypeOf child Is T Then found.Add(CType(child, T))
            found.AddRange(FindAll(Of T)(child))
        Next
        Return found
    End Function

    ''' <summary>
    ''' Drives the open wizard on each tick: the page shown gets its values from onPage, then Next (Finish on the last
    ''' page). A second timer answers a file dialog the page opens with the metadata file (a timer does not tick while
    ''' its own handler waits on a modal dialog) and ends a wizard stuck for a minute. Both timers end with the wizard.
    ''' </summary>
    Private Function DriveWizard(ByVal configurator As TaskWizard.TaskConfigurator, ByVal onPage As Action(Of Control), ByVal pages As List(Of String)) As DialogResult
        Dim fileDialogTimer As New Timer With {.Interval = 200}
        Dim started As DateTime = DateTime.Now
        AddHandler fileDialogTimer.Tick,
            Sub()
                If DateTime.Now - started > TimeSpan.FromSeconds(60) Then
                    ' A page that never lets the wizard on (a message box, a load that hangs): every window closes, so
                    ' the test fails instead of waiting.
                    fileDialogTimer.Stop()
                    For Each open As Form In New List(Of Form)(Application.OpenForms.Cast(Of Form)())
                        open.DialogResult = DialogResult.Abort
                    Next
                    Return
                End If
                For Each open As Form In Application.OpenForms
                    ' The file dialog (Mono's own form): the file name typed, then Open.
                    If open.Visible AndAlso open.GetType().Namespace = "System.Windows.Forms" AndAlso open.GetType().Name = "DialogForm" Then
                        For Each box As ComboBox In FindAll(Of ComboBox)(open)
                            If box.DropDownStyle = ComboBoxStyle.DropDown AndAlso box.GetType() Is GetType(ComboBox) Then box.Text = _metadataFile
                        Next
                        FindAll(Of Button)(open).Find(Function(b) b.Text.Replace("&", "") = "Open").PerformClick()
                        Return
                    End If
                Next
            End Sub
        Dim wizardTimer As New Timer With {.Interval = 200}
        AddHandler wizardTimer.Tick,
            Sub()
                Dim wizard As Form = Nothing
                For Each open As Form In Application.OpenForms
                    If open.Visible AndAlso open.GetType().FullName = "TaskWizard.TaskWizardForm" Then wizard = open
                Next
                If wizard Is Nothing Then Return
                Dim page As Control = Find(wizard, "WizardPageContainerPanel").Controls(0)
                If pages.Count > 0 AndAlso pages(pages.Count - 1) = page.GetType().Name Then Return
                pages.Add(page.GetType().Name)
                onPage(page)
                If wizard.IsDisposed OrElse Not wizard.Visible Then Return
                Dim nextButton As Button = CType(Find(wizard, "Next_Button"), Button)
                If nextButton.Enabled Then
                    nextButton.PerformClick()
                Else
                    wizardTimer.Stop()
                    CType(Find(wizard, "Finish_Button"), Button).PerformClick()
                End If
            End Sub
        ' Messages an earlier test's windows left in the queue (a close of the active window) are handled first.
        Dim settled As DateTime = DateTime.Now.AddMilliseconds(500)
        While DateTime.Now < settled
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        fileDialogTimer.Start()
        wizardTimer.Start()
        Try
            Return configurator.ShowWizard()
        Finally
            wizardTimer.Dispose()
            fileDialogTimer.Dispose()
        End Try
    End Function

    <Fact>
    Public Sub NewTaskIsSavedUnderTheNameGivenInTheWizard()
        Dim configurator As New TaskWizard.TaskConfigurator With {.TaskName = String.Empty, .TaskType = SimpleTaskType, .ISNewTask = True, .ApplicationPath = _root}
        Dim pages As New List(Of String)

        Dim result As DialogResult = DriveWizard(configurator,
            Sub(page)
                Select Case page.GetType().Name
                    Case "FillInFieldPage"
                        ' The metadata file is chosen through the page's Browse button, then loaded. The file dialog opens in
                        ' the test's folder (else in the last folder it remembers, which an earlier run may have deleted).
                        CType(page, App.Credentials.FillInFieldPage).FileDialog.InitialDirectory = _root
                        CType(Find(page, "btnBrowseCSV"), Button).PerformClick()
                    Case "SettingsPage"
                        Find(page, "TaskNameBox").Text = "Quarterly reports"
                End Select
            End Sub, pages)

        Assert.Equal(DialogResult.OK, result)
        Assert.Contains("FillInFieldPage", pages)
        Assert.Equal("Quarterly reports", configurator.TaskName)
        Assert.True(Pelvera.DMS.TaskManager.IsTaskExists("Quarterly reports"))
        Dim saved As New ImportModel.ContentSource("Quarterly reports", SimpleTaskType)
        Assert.Equal(_metadataFile.ToLower(), saved.MetadataFileName)
    End Sub

    <Fact>
    Public Sub EditedTaskSavesTheChangedAppendMode()
        Dim task As New ImportModel.ContentSource(String.Empty, SimpleTaskType)
        task.TaskName = "Invoices"
        task.MetadataFileName = _metadataFile.ToLower()
        task.Save()
        Dim configurator As New TaskWizard.TaskConfigurator With {.TaskName = "Invoices", .TaskType = SimpleTaskType, .ApplicationPath = _root}

        Dim result As DialogResult = DriveWizard(configurator,
            Sub(page)
                If page.GetType().Name = "FillInFieldPage" Then CType(Find(page, "RadioCSVFile"), RadioButton).Checked = True
            End Sub, New List(Of String))

        Assert.Equal(DialogResult.OK, result)
        Dim saved As New ImportModel.ContentSource("Invoices", SimpleTaskType)
        Assert.Equal(FillInFieldAppendType.AlwaysAddNewValues, saved.Metadata.FillInFieldAppendType)
        Assert.Equal(_metadataFile.ToLower(), saved.MetadataFileName)
    End Sub

    <Fact>
    Public Sub EditedTaskSavesThePermissionOptionsOfItsResultPage()
        ' The server task's navigator (ServerTaskPage) shows the permissions page (ResultPage); it is enabled for a task
        ' with a permissions template.
        Const ServerTaskType As String = "SourceADMutiple"
        Dim task As New ImportModel.ContentSource(String.Empty, ServerTaskType)
        task.TaskName = "Contracts"
        task.MetadataFileName = _metadataFile.ToLower()
        task.PermissionsMappingOptions.PermissionsTemplateName = "Default"
        task.Save()
        ' The mapping page (ColumnMappingPage, before the permissions page) keeps a permission template it lists.
        Dim permissionFolder As String = AppEnvironmentHost.CredentialLookup.TemplatesFolder & TaskWizard.UiText.UserPermissionFolder
        Directory.CreateDirectory(permissionFolder)
        File.WriteAllText(Path.Combine(permissionFolder, "Default" & TaskWizard.UiText.txt), "")
        Dim configurator As New TaskWizard.TaskConfigurator With {.TaskName = "Contracts", .TaskType = ServerTaskType, .ApplicationPath = _root}
        Dim pages As New List(Of String)

        Dim result As DialogResult = DriveWizard(configurator,
            Sub(page)
                If page.GetType().Name = "PermissionsPage" Then
                    CType(Find(page, "dt"), RadioButton).Checked = True
                    CType(Find(page, "rbGrantPermissionYes"), RadioButton).Checked = True
                    CType(Find(page, "rbExistingPermssionsReplace"), RadioButton).Checked = True
                End If
            End Sub, pages)

        Assert.Equal(DialogResult.OK, result)
        Assert.Contains("PermissionsPage", pages)
        Dim saved As PermissionsMappingOptions = New ImportModel.ContentSource("Contracts", ServerTaskType).PermissionsMappingOptions
        Assert.Equal(NTFSMappingOptions.MigrateNTFSPermissionFromSourceToDestinationRootFolder, saved.NTFSPermissionsMappingOptions)
        Assert.Equal(GrantPermissionsOption.GrantPermissionsToSourceUsers, saved.GrantUserPermissions)
        Assert.Equal(PermissionsExistingOptions.ReplaceExistingPermissionsWithSource, saved.PermissionsExistingOptions)
    End Sub

    <Fact>
    Public Sub NewDestinationTaskOpensTheWizardOnItsDescriptionPage()
        ' A destination task's type opens the dynamic navigator (DynamicTaskPage), which adds its task page only for the
        ' task types it knows; for another type the wizard still opens on its first page.
        Dim configurator As New TaskWizard.TaskConfigurator With {.TaskName = String.Empty, .TaskType = "DestinationSharePointSite", .ISNewTask = True, .ApplicationPath = _root}
        Dim pages As New List(Of String)
        Dim wizardTimer As New Timer With {.Interval = 200}
        AddHandler wizardTimer.Tick,
            Sub()
                For Each open As Form In Application.OpenForms
                    If open.Visible AndAlso open.GetType().FullName = "TaskWizard.TaskWizardForm" Then
                        wizardTimer.Stop()
                        pages.Add(Find(open, "WizardPageContainerPanel").Controls(0).GetType().Name)
                        open.DialogResult = DialogResult.Abort
                        Return
                    End If
                Next
            End Sub
        wizardTimer.Start()
        Try
            Assert.Equal(DialogResult.Abort, configurator.ShowWizard())
        Finally
            wizardTimer.Dispose()
        End Try
        Assert.Equal({"DescriptionPage"}, pages)
    End Sub

End Class
