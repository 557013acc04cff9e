' The other dialogs of 008's two windows (App.Forms.MainForm, App.TaskTree.MainForm) that their commands open, behind
' the windows' licence checks (the window is built, not shown).
Public Class WindowDialogsTests

    Public Sub New()
        ' What the start (App.Program) sets up before the window.
        Pelvera.Windows.Application.Usage.Product.InitializeProductInfo(System.Diagnostics.FileVersionInfo.GetVersionInfo(GetType(App.Program).Assembly.Location))
        Dim writer As Pelvera.Windows.Application.Logging.IErrorLogWriter = Pelvera.Windows.Application.Logging.ErrorLog.CreateErrorLogWriter(Pelvera.Windows.Application.Logging.LogFileType.Text)
        writer.ErrorLogPath = System.IO.Path.GetTempPath()
        App.Startup.Application.CurrentApplication = New App.Startup.Application()
    End Sub

    <Fact>
    Public Sub TaskHistoryOpensTheTaskHistoryWindow()
        Using window As New App.Forms.MainForm()
            TaskManagerDialogTests.ClickAndAnswer(Of App.Retention.TaskHistoryForm)(window.deleteButton,
                Sub(history) history.Close())
        End Using
    End Sub

    <Fact>
    Public Sub AboutOpensTheAboutDialogWithTheProductName()
        Dim title As String = Nothing
        Using window As New App.TaskTree.MainForm()
            TaskManagerDialogTests.ClickAndAnswer(Of App.Dialogs.LicenseInfoForm)(window.AboutMenuItem,
                Sub(about)
                    title = about.Text
                    about.Close()
                End Sub)
        End Using
        Assert.EndsWith(Pelvera.Windows.Application.Usage.Product.ShortName, title)
    End Sub

    <Fact>
    Public Sub CleanupHistoryOpensTheRetentionWindowWhoseCleanupWantsANumberOfRuns()
        Dim enabledBefore As Boolean = True
        Dim enabledAfter As Boolean = False
        Using window As New App.TaskTree.MainForm()
            TaskManagerDialogTests.ClickAndAnswer(Of App.Retention.RetentionCleanupForm)(window.CleanupHistoryMenuItem,
                Sub(cleanup)
                    cleanup.txtRetainByRuns.Text = ""
                    enabledBefore = cleanup.cmdCleanup.Enabled
                    cleanup.txtRetainByRuns.Text = "3"
                    enabledAfter = cleanup.cmdCleanup.Enabled
                    cleanup.Close()
                End Sub)
        End Using
        Assert.False(enabledBefore)
        Assert.True(enabledAfter)
    End Sub

    <Fact>
    Public Sub HelpContentsWithoutItsHelpFileSaysSo()
        Dim caption As String = Nothing
        Using window As New App.TaskTree.MainForm()
            ' The window is not shown: the one visible form is the message the command shows.
            TaskManagerDialogTests.ClickAndAnswer(Of Form)(window.ContentsMenuItem,
                Sub(message)
                    caption = message.Text
                    message.Close()
                End Sub)
        End Using
        Assert.Equal(Pelvera.Windows.Application.Usage.Product.Name, caption)
    End Sub

    ''' <summary>
    ''' The run strips' refresh items: the task manager's history Refresh reloads the selected task's runs from
    ''' the history store, the launcher's "Refresh List" (RefreshItemList) reloads the tasks and empties the run grid; a run
    ''' row that no store holds goes in both.
    ''' </summary>
    <Fact>
    Public Sub RefreshOnTheRunStripsReloadsTheirLists()
        Using window As New App.TaskTree.MainForm()
            Dim grid As DataGridView = window.TaskHistoryGridView
            Dim handle As IntPtr = grid.Handle
            grid.Rows.Add("10:00", "10:05", "0:05", "stale", False, "alice")
            window.RefreshTaskHistoryButton.PerformClick()
            Assert.Equal(0, grid.Rows.Count)
        End Using
        Using launcher As New App.Forms.MainForm()
            Dim runs As DataGridView = launcher.gridView
            Dim handle As IntPtr = runs.Handle
            runs.Rows.Add("10:00", "10:05", "0:05", "alice", False, "stale")
            ' The designer leaves the item disabled and no line enables it.
            launcher.helpButton.Enabled = True
            launcher.helpButton.PerformClick()
            Assert.Equal(0, runs.Rows.Count)
        End Using
    End Sub

    ''' <summary>Selecting a run reads its user from the grid's SourceUserColumn and its log path from the row,
    ''' the path Open Log Folder starts.</summary>
    <Fact>
    Public Sub SelectingARunReadsItsUserAndLogPath()
        Using window As New App.TaskTree.MainForm()
            Dim grid As DataGridView = window.TaskHistoryGridView
            Dim handle As IntPtr = grid.Handle
            grid.Rows.Add("10:00", "10:05", "0:05", "first", False, "alice")
            grid.Rows.Add("11:00", "11:05", "0:05", "second", False, "bob")
            grid.Rows(0).Tag = "/logs/run1"
            grid.Rows(1).Tag = "/logs/run2"
            grid.CurrentCell = grid.Rows(1).Cells(0)
            Assert.Equal("bob", window.SourceDomainUserName)
            Assert.Equal("/logs/run2", window.ActivityLogPath)
        End Using
    End Sub

    ''' <summary>A category file whose entry has no colour still leaves the all-categories entry selected.</summary>
    <Fact>
    Public Sub ACategoryWithoutColourLeavesAllCategoriesSelected()
        Dim categoryFile As String = String.Concat(App.AppPaths.ConfigurationPath, App.TaskTree.ResourceStrings.CategoryFileName)
        System.IO.Directory.CreateDirectory(App.AppPaths.ConfigurationPath)
        System.IO.File.WriteAllText(categoryFile, "<categories><" & App.TaskTree.ResourceStrings.CategoryElementName & " " & App.TaskTree.ResourceStrings.NameAttribute & "=""Reports"" /></categories>")
        Try
            Using window As New App.TaskTree.MainForm()
                GetType(App.TaskTree.MainForm).GetMethod("LoadTaskCategories", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(window, Nothing)
                Assert.Equal(App.TaskTree.ResourceStrings.AllCategories, CType(window.cbTaskListCategory.SelectedItem, CategoryItem)?.CategoryName)
            End Using
        Finally
            System.IO.File.Delete(categoryFile)
        End Try
    End Sub

    <Fact>
    Public Sub WebSingleSignonDashboardOpensTheSiteSignInDashboard()
        Using window As New App.TaskTree.MainForm()
            TaskManagerDialogTests.ClickAndAnswer(Of SharePointConnection.SsoDashboardForm)(window.WebSingleSignonDashboardToolStripMenuItem,
                Sub(dashboard) dashboard.Close())
        End Using
    End Sub

End Class
