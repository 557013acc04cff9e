Imports Pelvera.DocKIT.AllList.Updating.Model
Imports Pelvera.Windows.Application.Logging

' The tests point the program's data folder (an environment variable) at a folder of their own: one after the other.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Job 6, copy a task under a new name: the start (starts/ListUpdater) with the arguments
''' "task type copy new-name", behind its licence check, through 022's task copier.
''' </summary>
Public Class StartTests

    ''' <summary>The batch updating task type (023's ListManagement.AllListUpdatingBatchMode).</summary>
    Private Const UpdatingTask As String = "AllListUpdatingBatchMode"

    <Fact>
    Public Sub CopyArgumentsSaveTheTaskUnderTheNewNameAndRefuseATakenName()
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

End Class
