Imports System.Reflection
Imports System.Xml.Linq
Imports Pelvera.Dockit.Importing.Model
Imports Pelvera.Dockit.Importing.ProcessManagement
Imports Pelvera.Windows.Application.Logging
Imports Names = Pelvera.Dockit.Importing.Model.LocalizableString

''' <summary>
''' Job 7 of the importer, the re-import of a run's failed items: 027's re-import filter (ReImportFilter) on a saved task
''' and the folder of its earlier run lists the items of the run's item index (010's OldTaskSettings.ReimportItems), an
''' item is unticked, and OK saves the choice with the task (its re-import list and file, the copied activity file).
''' </summary>
Public Class ReimportFailedItemsTests
    Implements IDisposable

    Private Const TaskName As String = "ReimportShare"
    Private ReadOnly _root As String = Path.Combine(Path.GetTempPath(), "reimport-items-" & Guid.NewGuid().ToString("N"))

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

    ''' <summary>An entry of the run's item index, with the attributes ItemsToReimport.Read reads.</summary>
    Private Shared Function Change(ByVal index As Integer, ByVal source As String, ByVal destination As String, ByVal modified As Integer, ByVal notFound As Integer) As XElement
        Return New XElement(Names.ItemIndexChangesElementName,
            New XAttribute(Names.ImportLogSourceIndex, index),
            New XAttribute(Names.ItemIndexSourceAttributeName, source),
            New XAttribute(Names.ItemIndexDestinationAttributeName, destination),
            New XAttribute(Names.ItemIndexChangeIndexAttributeName, index),
            New XAttribute(Names.ItemIndexFileIndexAttributeName, 1),
            New XAttribute(Names.ItemIndexModifiedAttributeName, modified),
            New XAttribute(Names.ItemIndexRemovedAttributeName, 0),
            New XAttribute(Names.ItemIndexRenamedAttributeName, 0),
            New XAttribute(Names.ItemIndexAddedAttributeName, 0),
            New XAttribute(Names.ItemIndexErrorNotFoundAttributeName, notFound),
            New XAttribute(Names.ItemIndexErrorCheckedOutAttributeName, 0),
            New XAttribute(Names.ReImportEntryResultAttributeName, "Failed"),
            New XAttribute(Names.ReImportEntryRemarksAttributeName, "not found"),
            New XAttribute(Names.ImportLogFileSize, 2),
            New XAttribute(Names.ItemIndexCreationTimeAttributeName, 0),
            New XAttribute(Names.ItemIndexErrorTypeAttributeName, ""),
            New XAttribute(Names.ItemIndexCommentsAttributeName, ""),
            New XAttribute(Names.ItemIndexErrorDescription, ""))
    End Function

    <Fact>
    Public Sub UntickedItemIsLeftOutOfTheSavedReimport()
        Dim created As New TaskSettings("", TaskTypeValue.DocumentMigration)
        created.TaskName = TaskName
        Assert.True(created.Save(True))
        ' The earlier run's folder: its item index and activity files.
        Dim history As String = Path.Combine(Pelvera.DMS.TaskManager.TaskHistoryFolderPath, TaskName)
        Directory.CreateDirectory(history)
        Dim share As String = Path.Combine(_root, "share")
        Directory.CreateDirectory(share)
        Dim reports As String = Path.Combine(share, "reports.txt")
        System.IO.File.WriteAllText(reports, "reports")
        Dim minutes As String = Path.Combine(share, "minutes.txt")
        System.IO.File.WriteAllText(minutes, "minutes")
        Dim library As String = "http://127.0.0.1/sites/importer/Shared Documents"
        Call New XElement("Items", Change(1, reports, library, 2, 1), Change(2, minutes, library, 1, 3)).Save(Path.Combine(history, "ItemDetails.xml"))
        System.IO.File.WriteAllText(Path.Combine(history, "ReimportActivity.csv"), "Index,Status" & vbCrLf & "2,Failed" & vbCrLf)
        System.IO.File.WriteAllText(Path.Combine(history, "ReimportErrorActivity.csv"), "Index,Status" & vbCrLf)

        Dim task As New TaskSettings(TaskName, TaskTypeValue.DocumentMigration)
        Dim result As DialogResult
        Dim listed As New List(Of String)
        Using filter As New Pelvera.Dockit.UIManagement.ReImportFilter(task, history)
            Dim control = Function(name As String) CType(filter.GetType().GetProperty(name, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(filter), Control)
            Dim grid As DataGridView = CType(control("ItemsDataGridView"), DataGridView)
            ' Mono's grid can't paint an Icon in an image column (a .NET grid can): the failed paints left the graphics
            ' state broken, and a later test's host crashed in native code. The test hands the grid the icon's bitmap.
            AddHandler grid.CellFormatting,
                Sub(o As Object, e As DataGridViewCellFormattingEventArgs)
                    If TypeOf e.Value Is System.Drawing.Icon Then
                        e.Value = DirectCast(e.Value, System.Drawing.Icon).ToBitmap()
                        e.FormattingApplied = True
                    End If
                End Sub
            ' The window is modal: a timer drives it once its items are listed, and ends it if they never are.
            Dim driver As New Timer With {.Interval = 200}
            Dim started As DateTime = DateTime.Now
            AddHandler driver.Tick,
                Sub()
                    If grid.Rows.Count < 2 Then
                        If DateTime.Now - started > TimeSpan.FromSeconds(20) Then
                            driver.Stop()
                            filter.DialogResult = DialogResult.Abort
                        End If
                        Return
                    End If
                    driver.Stop()
                    For Each row As DataGridViewRow In grid.Rows
                        listed.Add(row.Cells("SettingsColumn").Value & "=" & row.Cells("Errors").Value)
                    Next
                    ' A click on the second item's tick, as the grid raises it; then OK.
                    GetType(DataGridView).GetMethod("OnCellContentClick", BindingFlags.Instance Or BindingFlags.NonPublic) _
                        .Invoke(grid, New Object() {New DataGridViewCellEventArgs(grid.Columns("DoesIncludeColumn").Index, 1)})
                    CType(control("cmdOK"), Button).PerformClick()
                End Sub
            driver.Start()
            ' Mono's grid can't paint the rows' view icon (an Icon in an image column that doesn't take icons): the
            ' paint's error goes to the program's handler, as 006's start sets one, instead of ending the window.
            Dim paintErrors As New List(Of Exception)
            Dim onThreadException As Threading.ThreadExceptionEventHandler = Sub(o, e) paintErrors.Add(e.Exception)
            AddHandler Application.ThreadException, onThreadException
            result = filter.ShowDialog()
            RemoveHandler Application.ThreadException, onThreadException
        End Using

        Assert.Equal(New String() {reports & "=1", minutes & "=3"}, listed)
        Assert.Equal(DialogResult.OK, result)
        Dim included = task.ReimportItems.ReimportTable.Rows.Cast(Of DataRow)().ToDictionary(Function(row) CStr(row(Names.ImportLogSourcePath)), Function(row) CBool(row(Names.ImportLogDoesInclude)))
        Assert.True(included(reports))
        Assert.False(included(minutes))
        Assert.Equal(3, System.IO.File.ReadAllLines(task.TaskSettingsReimportCSVFile).Length)
        Assert.True(System.IO.File.Exists(task.TaskSettingReimportActivityFile))
        Assert.True(New TaskSettings(TaskName, TaskTypeValue.DocumentMigration).CreatedThroughReimportFeature)
    End Sub

End Class

''' <summary>
''' Job 7 of the importer, the credential profiles: 027's profile manager (SharePointConnection.CredentialManagerForm, as
''' the task wizard's account page opens it) adds a profile through its account dialog (RunAsDialog) into the stored
''' profiles (016's ProfileManagerBase on the credential store) and lists it.
''' </summary>
Public Class CredentialProfilesTests
    Implements IDisposable

    Private ReadOnly _root As String = Path.Combine(Path.GetTempPath(), "credential-profiles-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(Path.Combine(_root, "log"))
        Environment.SetEnvironmentVariable("CREDENTIAL_STORE_PATH", Path.Combine(_root, "credentials.xml"))
        ErrorLog.CreateErrorLogWriter(LogFileType.Text).ErrorLogPath = Path.Combine(_root, "log")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ErrorLog.CloseErrorLogWriter(ErrorLog.ActiveErrorLogWriter)
        Environment.SetEnvironmentVariable("CREDENTIAL_STORE_PATH", Nothing)
        Try
            Directory.Delete(_root, True)
        Catch ex As IOException
        End Try
    End Sub

    Private Shared Function Field(Of T As Control)(ByVal owner As Object, ByVal name As String) As T
        Return CType(owner.GetType().GetProperty(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(owner), T)
    End Function

    <Fact>
    Public Sub AddedProfileIsStoredAndListed()
        Dim listed As New List(Of String)
        Using manager As New SharePointConnection.CredentialManagerForm()
            ' Both windows are modal: a timer drives them (Add, the account dialog's boxes and OK, then Close) and ends them
            ' if they hang.
            Dim driver As New Timer With {.Interval = 200}
            Dim started As DateTime = DateTime.Now
            Dim added As Boolean = False
            Dim entered As Boolean = False
            AddHandler driver.Tick,
                Sub()
                    Dim account As SharePointConnection.RunAsDialog = Application.OpenForms.OfType(Of SharePointConnection.RunAsDialog)().FirstOrDefault()
                    If DateTime.Now - started > TimeSpan.FromSeconds(30) Then
                        driver.Stop()
                        If account IsNot Nothing Then account.DialogResult = DialogResult.Abort
                        manager.DialogResult = DialogResult.Abort
                    ElseIf Not added AndAlso manager.Visible Then
                        added = True
                        manager.BeginInvoke(New MethodInvoker(AddressOf Field(Of Button)(manager, "AddButton").PerformClick))
                    ElseIf account IsNot Nothing AndAlso account.Visible AndAlso Not entered Then
                        entered = True
                        account.txtUserName.Text = "CONTOSO\importer"
                        account.txtPassword.Text = "importer-pw"
                        account.txtConfirmPassword.Text = "importer-pw"
                        account.BeginInvoke(New MethodInvoker(AddressOf Field(Of Button)(account, "cmdOK").PerformClick))
                    ElseIf entered AndAlso account Is Nothing Then
                        driver.Stop()
                        listed.AddRange(Field(Of ListBox)(manager, "ProfileList").Items.Cast(Of String)())
                        manager.Close()
                    End If
                End Sub
            driver.Start()
            manager.ShowDialog()
            driver.Dispose()
        End Using

        Assert.Equal(New String() {"CONTOSO\importer"}, listed)
        Assert.True(Pelvera.DMS.ProfileManagerBase.IsProfileExists("CONTOSO\importer"))
    End Sub

End Class

''' <summary>
''' Job 7 of the importer, the schedule: the other version's task wizard (TaskNavigation.SimpleTaskNavigator in its form)
''' with a schedule chosen on its schedule page (App/Scheduling/ScheduleTaskPage: optCreateSchedule, the run-as account
''' and its password dialog) saves the task with its schedule (017's ScheduleTaskSettings), which is put in the scheduler
''' (its stand-in's store).
''' </summary>
Public Class ScheduleTaskTests
    Implements IDisposable

    Private ReadOnly _root As String = Path.Combine(Path.GetTempPath(), "schedule-task-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(Path.Combine(_root, "log"))
        Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", Path.Combine(_root, "data"))
        Environment.SetEnvironmentVariable("CREDENTIAL_STORE_PATH", Path.Combine(_root, "credentials.xml"))
        Environment.SetEnvironmentVariable(VSSSCHEDULEMGR.JobScheduler.StoreVariable, Path.Combine(_root, "schedule"))
        ErrorLog.CreateErrorLogWriter(LogFileType.Text).ErrorLogPath = Path.Combine(_root, "log")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ErrorLog.CloseErrorLogWriter(ErrorLog.ActiveErrorLogWriter)
        For Each variable As String In New String() {"PELVERA_DATA_ROOT", "CREDENTIAL_STORE_PATH", VSSSCHEDULEMGR.JobScheduler.StoreVariable}
            Environment.SetEnvironmentVariable(variable, Nothing)
        Next
        Try
            Directory.Delete(_root, True)
        Catch ex As IOException
        End Try
    End Sub

    Private Shared Function Find(ByVal parent As Control, ByVal name As String) As Control
        Dim found As Control() = parent.Controls.Find(name, True)
        Return If(found.Length = 0, Nothing, found(0))
    End Function

    <Fact>
    Public Sub ScheduledTaskIsPutInTheScheduler()
        Const TaskName As String = "Contoso nightly"
        Dim task As New App2.TaskSettings2("", TaskTypes.MetadataTask)
        Dim session As New TaskWizard.TaskConfigurator With {.TaskName = "", .TaskType = TaskTypes.MetadataTask, .ISNewTask = True, .ApplicationPath = _root}
        Dim pages As New List(Of String)
        Dim result As DialogResult
        Using host As New TaskNavigation.TaskNavigatorForm()
            host.TaskSettings = task
            host.WizardBaseObject = session
            host.Navigator = New TaskNavigation.SimpleTaskNavigator(host.ContainerPanel, task)
            ' The wizard and the schedule's password dialog are modal: a timer drives them (each view's values, then Next,
            ' Finish on the last), and ends them if they hang.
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
                    Dim password As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(open) open.Visible AndAlso open.GetType().Name = "SchedulePasswordDialog")
                    If password IsNot Nothing Then
                        Find(password, "txtPassword").Text = "runner-pw"
                        Find(password, "txtConfirmPassword").Text = "runner-pw"
                        password.BeginInvoke(New Action(AddressOf CType(Find(password, "cmdOk"), Button).PerformClick))
                        Return
                    End If
                    If Not host.Visible OrElse host.ContainerPanel.Controls.Count = 0 Then Return
                    Dim page As Control = host.ContainerPanel.Controls(0)
                    If pages.Count > 0 AndAlso pages(pages.Count - 1) = page.GetType().Name Then Return
                    pages.Add(page.GetType().Name)
                    If page.GetType().Name = "ScheduleTaskPage" Then
                        Find(page, "txtExportTaskName").Text = TaskName
                        Find(page, "InteractiveProfileList").Text = "CONTOSO\importer"
                        Find(page, "PasswordTextBox").Text = "importer-pw"
                        CType(Find(page, "optCreateSchedule"), RadioButton).Checked = True
                        Find(page, "txtRunAs").Text = "CONTOSO\runner"
                        CType(Find(page, "cmbScheduledTask"), ComboBox).SelectedIndex = 0
                    End If
                    If host.NextButton.Enabled Then
                        host.BeginInvoke(New Action(AddressOf host.NextButton.PerformClick))
                    Else
                        timer.Stop()
                        host.BeginInvoke(New Action(AddressOf host.FinishButton.PerformClick))
                    End If
                End Sub
            timer.Start()
            result = host.ShowDialog()
            timer.Dispose()
        End Using

        Assert.Equal(DialogResult.OK, result)
        Assert.Contains("ScheduleTaskPage", pages)
        Assert.True(task.ScheduleSettings.EnableSchedule)
        Assert.Equal("CONTOSO\runner", task.ScheduleSettings.UserName)
        Assert.Equal(Pelvera.Windows.Application.Schedule.ScheduleTaskRunType.Daily, task.ScheduleSettings.ScheduleRunType)
        ' The job in the task manager's scheduler: the run-as account and a daily trigger.
        Dim scheduler As Object = CreateObject(Pelvera.DMS.TaskManager.JobSchedulerProgID)
        scheduler.Connect = Pelvera.DMS.TaskManager.JobSchedulerHandle
        Dim job As Object = scheduler.GetTask(TaskName)
        Assert.Equal("CONTOSO\runner", CStr(job.AccountName))
        Assert.Equal(0, CInt(job.GetTrigger(1).Type))
    End Sub

End Class
