Imports System.IO
Imports CleanupWizard
Imports Pelvera.Windows.Application.Logging
Imports Xunit

' The product folder, the log writer and the scheduler store are process-wide state.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class CleanupWizardTests
    Implements IDisposable, IProcessCompletionSink

    Private ReadOnly _folder As String
    Private ReadOnly _previousDirectory As String
    Private _completed As Integer

    Public Sub New()
        _folder = Path.Combine(Path.GetTempPath(), "cleanup-tests-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(_folder)
        _previousDirectory = Environment.CurrentDirectory
        Environment.CurrentDirectory = _folder
        Environment.SetEnvironmentVariable(VSSSCHEDULEMGR.JobScheduler.StoreVariable, _folder)
        ' The cleanup ends on the Desktop folder (Mono takes it from XDG_DESKTOP_DIR).
        Environment.SetEnvironmentVariable("XDG_DESKTOP_DIR", _folder)
        Dim writer As IErrorLogWriter = ErrorLog.CreateErrorLogWriter(LogFileType.Text)
        writer.ProductName = "Cleanup"
        writer.ProductLongName = "Cleanup Tests"
        writer.ProductVersion = "1.0"
        writer.ErrorLogPath = _folder
        ' The program names its product folder at start; a unique one keeps the test to itself.
        Licensing.ProductInfo.ProductFolder = "CleanupTest" & Guid.NewGuid().ToString("N")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each folder As String In ProductFolders()
            If Directory.Exists(folder) Then Directory.Delete(folder, True)
        Next
        ErrorLog.CloseErrorLogWriter(ErrorLog.ActiveErrorLogWriter)
        Environment.SetEnvironmentVariable(VSSSCHEDULEMGR.JobScheduler.StoreVariable, Nothing)
        Environment.SetEnvironmentVariable("XDG_DESKTOP_DIR", Nothing)
        Environment.CurrentDirectory = _previousDirectory
        Try
            Directory.Delete(_folder, True)
        Catch ex As IOException
        End Try
    End Sub

    Private Sub ProcessCompleted() Implements IProcessCompletionSink.ProcessCompleted
        _completed += 1
    End Sub

    Private Shared Function ProductFolders() As String()
        Return New String() {Utilities.ApplicationPaths.CommonDataFolder(), Utilities.ApplicationPaths.TempFolder(),
                             Utilities.ApplicationPaths.CrashDumpsFolder(), Utilities.ApplicationPaths.SetupFilesFolder(),
                             Utilities.ApplicationPaths.LogFolder()}
    End Function

    Private Shared Sub CreateProductFolders()
        Directory.CreateDirectory(Path.Combine(Utilities.ApplicationPaths.CommonDataFolder(), "Nightly export"))
        File.WriteAllText(Path.Combine(Utilities.ApplicationPaths.CommonDataFolder(), "Nightly export", "task.xml"), "<task />")
        For Each folder As String In ProductFolders()
            Directory.CreateDirectory(folder)
        Next
    End Sub

    ''' <summary>
    ''' The options page's choice reaches the progress page through the shared settings, and the
    ''' worker removes the product's folders and tells the wizard when it is done.
    ''' </summary>
    <Fact>
    Public Sub ChosenWorkerFilesCleanup_RemovesTheProductFolders()
        CreateProductFolders()
        Dim settings As New CleanupSettings()
        Using options As New CleanupOptionsPage("CleanupOptions", settings), progress As New CleanupProgressPage("CleanupProgress", settings, Me)
            options.CleanupWorkerFilesOption.Checked = True
            ' Worker files need their scheduled tasks removed first: that choice is forced on.
            Assert.True(options.CleanupScheduleTaskOption.Checked)
            Assert.False(options.CleanupScheduleTaskOption.Enabled)
            Assert.True(options.Validate())
            options.Save()

            progress.RunCleanupWorker()
        End Using

        Assert.True(settings.CleanupScheduledTasks)
        Assert.Equal(1, _completed)
        For Each folder As String In ProductFolders()
            Assert.False(Directory.Exists(folder), folder)
        Next
    End Sub

    ''' <summary>
    ''' Removing only the scheduled tasks leaves the product's files on disk.
    ''' </summary>
    <Fact>
    Public Sub ScheduledTasksOnly_KeepsTheProductFolders()
        CreateProductFolders()
        Dim settings As New CleanupSettings() With {.CleanupScheduledTasks = True}
        Using progress As New CleanupProgressPage("CleanupProgress", settings, Me)
            progress.RunCleanupWorker()
        End Using

        Assert.Equal(1, _completed)
        Assert.True(File.Exists(Path.Combine(Utilities.ApplicationPaths.CommonDataFolder(), "Nightly export", "task.xml")))
    End Sub

    ''' <summary>
    ''' Removing the stored profiles empties the product's credential profiles.
    ''' </summary>
    <Fact>
    Public Sub StoredProfilesChoice_RemovesTheSavedProfiles()
        Environment.SetEnvironmentVariable("CREDENTIAL_STORE_PATH", Path.Combine(_folder, "credentials.xml"))
        Try
            Assert.True(Pelvera.DMS.ProfileManagerBase.AddProfile("TEST\alice", "secret"))
            Dim settings As New CleanupSettings() With {.CleanupStoredProfiles = True}
            Using progress As New CleanupProgressPage("CleanupProgress", settings, Me)
                progress.RunCleanupWorker()
            End Using
            Assert.Empty(Pelvera.DMS.ProfileManagerBase.GetProfiles())
        Finally
            Environment.SetEnvironmentVariable("CREDENTIAL_STORE_PATH", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The wizard as its start runs it: the options page's choice, Next, and the progress page
    ''' cleans up at once; Finish is offered when it is done.
    ''' </summary>
    <Fact>
    Public Sub WindowRunsTheChosenCleanupAndOffersFinish()
        CreateProductFolders()
        Using window As New CleanupWizardStart.CleanupWizardForm()
            window.Show()
            Assert.False(window.BackNavigationButton.Enabled)
            window.MainPanel.Controls.OfType(Of CleanupOptionsPage)().Single().CleanupWorkerFilesOption.Checked = True
            window.NextNavigationButton.PerformClick()
            Dim deadline As DateTime = DateTime.Now.AddMinutes(1)
            Do Until window.FinishNavigationButton.Enabled OrElse DateTime.Now > deadline
                System.Windows.Forms.Application.DoEvents()
                Threading.Thread.Sleep(50)
            Loop
            Assert.True(window.FinishNavigationButton.Enabled)
            Assert.True(window.Settings.CleanupScheduledTasks)
        End Using
        For Each folder As String In ProductFolders()
            Assert.False(Directory.Exists(folder), folder)
        Next
    End Sub
End Class
