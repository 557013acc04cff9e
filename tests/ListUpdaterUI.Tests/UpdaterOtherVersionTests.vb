Imports Pelvera.DocKIT.AllList.Updating.Model
Imports Pelvera.DocKIT.AllList
Imports Pelvera.Windows.Application.Logging

''' <summary>
''' The other version's task wizard of 022 (022_Pelvera/chain) as the list updater's start opens it for its task types
''' (starts/ListUpdater/Startup.OtherVersion.vb: TaskWizard.WizardBase → TaskWizardForm2 → its navigator), behind the
''' start's licence check (Startup.Run).
''' </summary>
Public Class UpdaterOtherVersionTests

    ''' <summary>
    ''' Job 3, copy/move files into a library with metadata from a lookup file: a saved copy-and-move task opened with the
    ''' SPQuery task type shows the update navigator's summary page, and Next goes on to the lookup page of its copy action.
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
            {"CopyReports", "GetUpdateSPQuery"}, "TaskWizardForm2",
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
            {"UpdateItems", "GetUpdateListItemTask", "GetUpdateListItem"}, "TaskWizardForm2",
            Sub(wizard, container)
                pages.Add(container.Controls(0).GetType().Name)
                DirectCast(wizard.Controls.Find("NextButton", True).Single(), Button).PerformClick()
                pages.Add(container.Controls.Cast(Of Control)().Single(Function(page) page.Visible).GetType().FullName)
            End Sub)
        Assert.Equal({"TaskSummaryView", "SiteWizard.SiteConnectionView"}, pages)
    End Sub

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
