Imports System.IO
Imports Pelvera.SPListX.Exporting.Model

' Jobs 1 and 2 from the list-exporter task manager (008 App.TaskTree.MainForm): New Task opens 015's wizard
' (TaskWizard.TaskWizardHost → TaskWizardForm), whose Next/Back hand the navigator its own step values; Copy and Delete
' act on the task selected in the window's tree (008 Added/CopyTaskCommands.vb → 015 ActivityReports.TaskCopier,
' Added/DeleteTaskCommands.vb).
Public Class TaskWizardSaveTests

    Public Sub New()
        Pelvera.Windows.Application.Usage.Product.InitializeProductInfo(System.Diagnostics.FileVersionInfo.GetVersionInfo(GetType(App.Program).Assembly.Location))
        Dim writer As Pelvera.Windows.Application.Logging.IErrorLogWriter = Pelvera.Windows.Application.Logging.ErrorLog.CreateErrorLogWriter(Pelvera.Windows.Application.Logging.LogFileType.Text)
        writer.ErrorLogPath = Path.GetTempPath()
        App.Startup.Application.CurrentApplication = New App.Startup.Application()
    End Sub

    Friend Shared Function PageShownIn(ByVal owner As Control) As Control
        For Each child As Control In owner.Controls
            If TypeOf child Is WizardViews.FormView AndAlso child.Visible Then Return child
            Dim inner As Control = PageShownIn(child)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function

    ''' <summary>Answers each open dialog of type T in turn, one answer a tick, until all are given.</summary>
    Private Shared Sub ClickAndAnswerInTurn(Of T As Form)(ByVal item As ToolStripItem, ByVal answers As Action(Of T)())
        Dim given As Integer = 0
        Using timer As New Timer With {.Interval = 100}
            AddHandler timer.Tick, Sub()
                                       For Each openForm As Form In Application.OpenForms
                                           If TypeOf openForm Is T AndAlso openForm.Visible AndAlso given < answers.Length Then
                                               Dim shown As T = DirectCast(openForm, T)
                                               Dim answer As Action(Of T) = answers(given)
                                               given += 1
                                               If given = answers.Length Then timer.Stop()
                                               ' Answered after the tick, so that a box the answer opens gets its own tick.
                                               shown.BeginInvoke(New MethodInvoker(Sub() answer(shown)))
                                               Exit For
                                           End If
                                       Next
                                   End Sub
            timer.Start()
            item.PerformClick()
        End Using
        Assert.Equal(answers.Length, given)
    End Sub

    <Fact>
    Public Sub NewTaskWizardStepsForwardToTheSitePageAndBack()
        Dim pages As New List(Of String)
        Using window As New App.TaskTree.MainForm()
            ClickAndAnswerInTurn(Of TaskWizard.TaskWizardForm)(window.NewTaskButton, {
                Sub(wizard)
                    pages.Add(PageShownIn(wizard).GetType().Name)
                    DirectCast(wizard.Controls.Find(App.Strings.StringTable.DecodeAt25680Len20(), True)(0), Button).PerformClick()
                    pages.Add(PageShownIn(wizard).GetType().Name)
                    DirectCast(wizard.Controls.Find(App.Strings.StringTable.DecodeAt23998Len20(), True)(0), Button).PerformClick()
                    pages.Add(PageShownIn(wizard).GetType().Name)
                    wizard.DialogResult = DialogResult.OK
                End Sub})
        End Using
        Assert.Equal({"ExportOptionsPage3", "SiteConnectionPage", "ExportOptionsPage3"}, pages)
    End Sub

    ''' <summary>
    ''' Opens the wizard, answers each page the navigator shows and presses its Next, and Finish on the last page;
    ''' True when the wizard closed with OK.
    ''' </summary>
    Private Shared Function WalkToFinish(ByVal open As Action, ByVal answer As Action(Of Control), ByVal pages As List(Of String)) As Boolean
        Dim closedWith As DialogResult = DialogResult.None
        Using timer As New Timer With {.Interval = 100}
            AddHandler timer.Tick, Sub()
                                       For Each openForm As Form In Application.OpenForms
                                           Dim wizard As TaskWizard.TaskWizardForm = TryCast(openForm, TaskWizard.TaskWizardForm)
                                           If wizard Is Nothing OrElse Not wizard.Visible Then Continue For
                                           Dim page As Control = PageShownIn(wizard)
                                           If pages.Count > 0 AndAlso pages(pages.Count - 1) = page.GetType().Name OrElse pages.Count > 15 Then
                                               ' A page that Next did not leave: the walk ends here.
                                               timer.Stop()
                                               wizard.DialogResult = DialogResult.Abort
                                               Exit For
                                           End If
                                           If pages.Count = 0 Then AddHandler wizard.FormClosed, Sub() closedWith = wizard.DialogResult
                                           pages.Add(page.GetType().Name)
                                           answer(page)
                                           Dim buttonName As String = If(TypeOf page Is App.Export.Forms.ScheduleSettingsPage, App.Strings.StringTable.EncodedText34(), App.Strings.StringTable.DecodeAt25680Len20())
                                           Dim button As Button = DirectCast(wizard.Controls.Find(buttonName, True)(0), Button)
                                           wizard.BeginInvoke(New MethodInvoker(Sub() button.PerformClick()))
                                           Exit For
                                       Next
                                   End Sub
            timer.Start()
            open()
        End Using
        Return closedWith = DialogResult.OK
    End Function

    ''' <summary>
    ''' Job 2: a saved task is edited in the wizard (metadata only instead of files and metadata: the file steps drop
    ''' out), saved by Finish, then copied and deleted through the task manager's Copy and Delete.
    ''' </summary>
    <Fact>
    Public Sub EditCopyThenDeleteASavedTask()
        Dim taskName As String = "v15c-task-" & Guid.NewGuid().ToString("N")
        Dim copyName As String = taskName & "-copy"
        Dim taskType As String = App.Strings.StringTable.ExportTaskViewType()
        Dim saved As TaskSettings = TaskSettings.CreateTaskSettings(String.Empty, taskType)
        saved.SetTaskName(taskName)
        ' A task saved with its site: the site page keeps it without connecting (SiteConnectionPage.Validate).
        saved.SourceSite.URL = "http://127.0.0.1:1/sites/test"
        saved.FileOptions.AttachmentFolderName = "Attachments"
        saved.FolderOptions.SearchFolderName = "Search"
        Assert.True(saved.Save())
        Assert.True(saved.FileOptions.ExportPhysicalFile)
        ' Saved items are read back through OLE DB, which Mono lacks (README): the task is edited as one whose items
        ' file is not there, and its items step gets its row as the items editor's Add puts it (ItemImportTests).
        File.Delete(saved.GetItemsFilePath())
        Dim copyPath As String = Pelvera.SPListX.TaskBase.BuildSettingsPath(copyName)
        Try
            ' The window hands the wizard the task's name and type (TaskWizardCommand.Create).
            Dim pages As New List(Of String)
            Dim edited As Boolean = WalkToFinish(Sub() App.TaskWizardCommand.Create(taskName, taskType).ShowWizard(),
                                                 Sub(page)
                                                     If pages.Count = 1 Then DirectCast(page, App.Export.Forms.ExportOptionsPage3).ExportMetadataOnlyOption.Checked = True
                                                     If TypeOf page Is App.Export.Forms.ExportItemsPage Then
                                                         DirectCast(DirectCast(page, App.Export.Forms.ExportItemsPage).Navigator, ActivityReports.ExportNavigator).TaskSettings.ExportItems.AddRow("1", "budget.txt", "http://127.0.0.1:1/sites/test/Contracts/budget.txt", String.Empty, 0, String.Empty)
                                                     End If
                                                 End Sub, pages)
            Assert.True(edited, String.Join(" > ", pages))
            Assert.Equal(9, pages.Count)
            Assert.False(TaskSettings.CreateInstance(taskName, String.Empty).FileOptions.ExportPhysicalFile)

            Using window As New App.TaskTree.MainForm()
                Dim handle As IntPtr = window.Handle
                Dim tree As DataGridView = DirectCast(window.Controls.Find("TaskTreeGridView", True)(0), DataGridView)
                ' The saved task's row, as the window adds it (see ListExportRunTests).
                Try
                    GetType(App.TaskTree.MainForm).GetMethod("LoadTaskBase", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(window, New Object() {taskName})
                Catch ex As Reflection.TargetInvocationException When TypeOf ex.InnerException Is ArgumentException
                End Try
                tree.Rows(tree.Rows.Count - 1).Selected = True
                window.CopyTaskButton.Enabled = True
                ClickAndAnswerInTurn(Of Form)(window.CopyTaskButton, {
                    Sub(box)
                        box.Controls.OfType(Of TextBox)().Single().Text = copyName
                        box.AcceptButton.PerformClick()
                    End Sub})
                Assert.True(File.Exists(copyPath))
                Assert.False(TaskSettings.CreateInstance(copyName, String.Empty).FileOptions.ExportPhysicalFile)

                ' A copy that succeeds reloads the tree; here the copy's Save ends at OLE DB, so the task's row is added again.
                Try
                    GetType(App.TaskTree.MainForm).GetMethod("LoadTaskBase", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(window, New Object() {taskName})
                Catch ex As Reflection.TargetInvocationException When TypeOf ex.InnerException Is ArgumentException
                End Try
                tree.Rows(tree.Rows.Count - 1).Selected = True
                window.DeleteTaskButton.Enabled = True
                window.DeleteTaskButton.PerformClick()
            End Using
            Assert.False(Directory.Exists(Path.GetDirectoryName(saved.GetSettingsPath())))
            Assert.True(File.Exists(copyPath))
        Finally
            For Each folder As String In {Path.GetDirectoryName(saved.GetSettingsPath()), Path.GetDirectoryName(copyPath)}
                If Directory.Exists(folder) Then Directory.Delete(folder, True)
            Next
        End Try
    End Sub

    ''' <summary>
    ''' The metadata type step (ExportOptionsPage4) clears the metadata file name mask when the type changes; a mask
    ''' entered afterwards on the metadata file step stays when the user comes back to the type step and leaves it again.
    ''' </summary>
    <Fact>
    Public Sub AMaskEnteredAfterTheMetadataTypeChangedIsKeptWhenTheTypeStepIsSavedAgain()
        Dim task As TaskSettings = TaskSettings.CreateTaskSettings(String.Empty, App.Strings.StringTable.ExportTaskViewType())
        task.Metadata.MetadataType = MetadataOptions.ExportMetadataType.Metadata
        Using host As New Panel()
            Dim page As New App.Export.Forms.ExportOptionsPage4("MetadataType", task)
            page.Navigator = New ExportTaskForms.ExportTaskView(host, task)
            page.Load()
            page.DefaultViewOption.Checked = True
            page.Save()
            task.Metadata.MetadataFileNameMask = "report-{ListName}"
            page.Save()
        End Using
        Assert.Equal(MetadataOptions.ExportMetadataType.View, task.Metadata.MetadataType)
        Assert.Equal("report-{ListName}", task.Metadata.MetadataFileNameMask)
    End Sub

End Class
